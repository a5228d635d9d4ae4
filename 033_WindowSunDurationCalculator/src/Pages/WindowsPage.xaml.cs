/*
 * Code-behind for the wizard page where the user picks which windows to include. It binds the view
 * model's Windows tree to the _tree control and expands the tree. It refuses to continue until at
 * least one window is included. The binding is made in the constructor and again on each
 * DataContext change. The tree is expanded when the page becomes visible, when its source updates
 * and after the model reports Finished.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using WindowSunDurationCalculator.ViewModel;
using WindowSunDurationCalculator.Tree;
using WindowSunDurationCalculator.Model;
using WindowSunDurationCalculator.Properties;
using WindowSunDurationCalculator.Analysis;

namespace WindowSunDurationCalculator.Pages
{
    /// <summary>
    /// Interaction logic for WindowsPage.xaml
    /// </summary>
    public partial class WindowsPage : UserControl, IWizardPage
    {
        public WindowsPage()
        {
            InitializeComponent();

            // The direct call covers a DataContext that is already set; the handler below repeats
            // it whenever the DataContext changes.
            SubscribeDataChange();
            DataContextChanged += (s, e) => SubscribeDataChange();

            _tree.SourceUpdated += (s, e) => ExpandTree(this, new RoutedEventArgs());
#pragma warning disable CA1416
            IsVisibleChanged += WindowsPage_IsVisibleChanged;
#pragma warning restore CA1416

            //Translate UI
            WindowSunDurationCalculator.modStrings.SetLanguage();
            btnCollapseAll.Content = Strings.LBL_CollapseAll;
            btnExpandAll.Content = Strings.LBL_ExpandAll;

            gvcName.Header = Strings.LBL_Name;
            gvcArea.Header = Strings.LBL_Area;
            gvcHeight.Header = Strings.LBL_Height;
            gvcIncluded.Header = Strings.LBL_Included;
            gvcLevel.Header = Strings.LBL_Level;
            gvcOrientation.Header = Strings.LBL_Orientation;
            gvcTransparent.Header = Strings.LBL_Transparent;
        }

        private void WindowsPage_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // NewValue holds the new IsVisible value, so the tree is expanded only when the page
            // becomes visible, not when it is hidden.
            if ((bool)e.NewValue) ExpandTree(this, new RoutedEventArgs());
        }

        private void SubscribeDataChange()
        {
            // Does nothing until a WizardViewModel is the DataContext; the DataContextChanged
            // handler tries again when one is set.
            if (Model == null) return;
            _tree.Model = Model.Windows;
            Model.ModelInfo.Finished += ModelInfo_Finished;
        }

        private void ModelInfo_Finished()
        {
            // The model is detached and later attached again so the tree rebuilds its nodes from
            // the finished data. The reattach and expand run through the application dispatcher,
            // so they happen on the UI thread whichever thread raised Finished.
            ITreeModel model = _tree.Model;
            _tree.Model = null;
            Task.Run(() =>
            {
                Application.Current.Dispatcher.Invoke(() =>
                {
                    _tree.Model = model;
                    ExpandTree(this, new RoutedEventArgs());
                });
            });
        }

        public string WizardPageTitle => Strings.LBL_SetupWindows;

        public string WizardPageDescription => Strings.LBL_ChooseWhichWindowsIncluded;

        public bool Validate()
        {
            if (Model == null) return false;
            // Counts the zones that have at least one included window; a count of zero means no
            // window is included anywhere.
            if (Model.Windows.Zones.Count(x => x.Windows.Count(y => y.Included) > 0) == 0)
            {
                MessageBox.Show(Strings.STR_NoWindowsHaveBeenIncluded, Strings.LBL_NoWindows, MessageBoxButton.OK, MessageBoxImage.Warning);
                return false;
            }
            return true;
        }

        private void ExpandTree(object sender, RoutedEventArgs e)
        {
            foreach (var node in _tree.Nodes)
            {
                if (node.IsExpandable) node.IsExpanded = true;
            }
        }

        private void CollapseTree(object sender, RoutedEventArgs e)
        {
            foreach (var node in _tree.Nodes)
            {
                if (node.IsExpandable) node.IsExpanded = false;
            }
        }

        private WizardViewModel Model => DataContext as WizardViewModel;
    }
}
