/*
 * Backs the window-selection page. It lists the model's zones as a tree, lets the user include or
 * exclude whole zones or single windows, and reports progress of the model extraction. The wizard
 * fills Zones once extraction finishes, and each change to the collection re-raises
 * LoadingInProgress. When the parent announces a new ModelInfo, this class subscribes to its
 * progress and finish events to update Status. As the tree model, it returns zones at the top
 * level and a zone's children below each zone.
 */
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using GalaSoft.MvvmLight.Command;
using System.Windows.Input;
using DaylightAnalysis;
using WindowSunDurationCalculator.Analysis;
using WindowSunDurationCalculator.Model;
using WindowSunDurationCalculator.Tree;

namespace WindowSunDurationCalculator.ViewModel
{
    class WindowsViewModel : INotifyPropertyChanged, ITreeModel
    {
        public event PropertyChangedEventHandler PropertyChanged;

        public ObservableCollection<TasZone> Zones { get; private set; }
        public ICommand IncludeItemCommand { get; private set; }
        public ICommand ExcludeItemCommand { get; private set; }

        public WizardViewModel _parent { get; private set; }

        /// <summary>
        /// Private property behind Status. It starts with the updating text, so progress shows
        /// before the first update arrives.
        /// </summary>
        private string _modelInfoStatus { get; set; }

        public WindowsViewModel(WizardViewModel parent)
        {
            Zones = new ObservableCollection<TasZone>();

            IncludeItemCommand = new RelayCommand<IEnumerable<object>>(IncludeItem);
            ExcludeItemCommand = new RelayCommand<IEnumerable<object>>(ExcludeItem);

            _parent = parent;

            Zones.CollectionChanged += Zones_CollectionChanged;
            parent.PropertyChanged += Parent_PropertyChanged;

            modStrings.SetLanguage();

            _modelInfoStatus = Properties.Strings.LBL_UpdatingAnalysisModel;
        }

        private void Parent_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if(e.PropertyName == "ModelInfo")
            {
                // Subscribes again on every ModelInfo change, so each new extractor feeds Status.
                // The progress value m is formatted into the localized updating text.
                _parent.ModelInfo.ProgressUpdate += (m) =>
                {
                    _modelInfoStatus = Properties.Strings.FMT_UpdatingAnalysisModel.FmtStr(m);
                    OnPropertyChanged("Status");
                };
                _parent.ModelInfo.Finished += () =>
                {
                    // Status becomes empty once extraction finishes.
                    _modelInfoStatus = string.Empty;
                    OnPropertyChanged("Status");
                };
            }
        }

        public string Status { get { return _modelInfoStatus; } }

        private void Zones_CollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            // Zones are added only after extraction completes, so each addition is a point at
            // which LoadingInProgress may have changed.
            OnPropertyChanged("LoadingInProgress");
        }

        private void IncludeItem(IEnumerable<object> items)
        {
            IncludeExcludeItem(items, true);
        }

        private void ExcludeItem(IEnumerable<object> items)
        {
            IncludeExcludeItem(items, false);
        }

        private void IncludeExcludeItem(IEnumerable<object> items, bool include)
        {
            foreach(var o in items)
            {
                // Items are tree nodes whose Tag holds a zone or a window. Exact type comparisons
                // mean that subclasses of either type are not matched.
                TreeNode n = o as TreeNode;

                if(n.Tag.GetType() == typeof(TasZone))
                {
                    var zone = n.Tag as TasZone;
                    // A zone's state is changed by setting every one of its windows, not by a flag
                    // on the zone.
                    foreach(var c in zone.Windows)
                    {
                        c.Included = include;
                    }
                }
                else if(n.Tag.GetType() == typeof(TasWindow))
                {
                    var win = n.Tag as TasWindow;
                    win.Included = include;
                }
            }

            // An empty name refreshes every binding, so each row's included state is re-read.
            OnPropertyChanged(string.Empty);
        }

        public IEnumerable GetChildren(object parent)
        {
            // A null parent stands for the tree root, which is the zone list; any other parent is
            // treated as a zone.
            if (parent == null)
                return Zones;
            else
                return (parent as TasZone).Children;
        }

        public bool HasChildren(object parent)
        {
            // Windows are leaves. Any other node is treated as a zone, and it has children only if
            // it holds at least one window.
            if (parent.GetType() == typeof (TasWindow))
                return false;

            var zone = parent as TasZone;
            return (zone.Windows != null) && (zone.Windows.Count > 0);
        }

        /// <summary>
        /// True until the parent's extraction task completes.
        /// </summary>
        public bool LoadingInProgress { get { return !_parent.ModelInfo.Task.IsCompleted; } }

        protected void OnPropertyChanged([CallerMemberName] string name=null)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }
    }
}
