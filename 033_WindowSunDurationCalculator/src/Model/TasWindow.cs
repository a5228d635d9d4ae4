/*
 * Holds one window's identity and geometry, fixed after construction except Area, and an Included
 * flag that the UI can toggle; setting Included raises PropertyChanged so bound views refresh. As
 * a tree item the window shows its Reference as its name and has no children.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using WindowSunDurationCalculator.misc;
using WindowSunDurationCalculator.Properties;
using WindowSunDurationCalculator.Tree;

namespace WindowSunDurationCalculator.Model
{
    public class TasWindow : ITreeListItem, INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        private bool _included { get; set; }
        public string Reference { get; private set; }
        public string TypeName { get; private set; }
        public double Area { get; set; }
        public double Orientation { get; private set; }
        public double Inclination { get; private set; }
        public double Level { get; private set; }
        public double Height { get; private set; }
        public bool Transparent { get; private set; }
        public string ParentZoneName { get; private set; }

        public bool Included
        {
            get => _included;
            // CallerMemberName fills in "Included" as the changed property name.
            set { _included = value; OnPropertyChanged(); }
        }

        //ITreeListItem
        public string Name => Reference;
        /// <summary>
        /// Returning null rather than an empty collection makes the window a leaf in the tree.
        /// </summary>
        public ObservableCollection<ITreeListItem> Children => null;

        public TasWindow(string reference, string typename, double area, double orientation, double inclination,
            double level, double height, bool transparent, string parentZone)
        {
            // The event fires before anyone can have subscribed, so in effect every new window
            // simply starts out included.
            Included = true;
            Reference = reference;
            TypeName = typename;
            Area = area;
            Orientation = orientation;
            Inclination = inclination;
            Level = level;
            Height = height;
            Transparent = transparent;
            ParentZoneName = parentZone;
        }


        protected void OnPropertyChanged([CallerMemberName]string name = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }
    }
}
