/*
 * Holds a named task's progress and status text. Setting either one raises PropertyChanged so a
 * bound view can refresh, while changing Name raises nothing.
 */
using System.ComponentModel;
using System.Runtime.CompilerServices;

namespace WindowSunDurationCalculator.ViewModel
{
    public class TaskInfo : INotifyPropertyChanged
    {
        private float _progress;
        private string _status;

        public event PropertyChangedEventHandler PropertyChanged;

        public TaskInfo(string name)
        {
            Name = name;
        }

        public string Name { get; set; }

        public float Progress 
        { 
            get 
            {
                return _progress; 
            }
            set
            {
                // The event fires on every assignment, even when the value did not change.
                _progress = value;

                OnPropertyChanged("Progress");
            }
        }

        public string Status
        {
            get
            {
                return _status;
            }
            set
            {
                _status = value;

                OnPropertyChanged("Status");
            }
        }

        /// <summary>
        /// CallerMemberName supplies the name only when the argument is omitted; both setters pass
        /// explicit names.
        /// </summary>
        protected void OnPropertyChanged([CallerMemberName] string name = null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }
    }
}
