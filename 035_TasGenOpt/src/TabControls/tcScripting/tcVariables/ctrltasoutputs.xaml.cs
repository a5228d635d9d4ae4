/*
 * User control that lists the TAS output names held by a document's variable manager and edits
 * them through a right-click menu. initialise must run before use, since it sets the list's data
 * context and the view model that every handler reads. Add shows a modal dialog and appends the
 * entered name unless it is null or already present. Delete removes the selected name, except the
 * cost-function name. Insert Reference hands the selected name to SetOutputValueRequest
 * subscribers. Whenever the control loses focus, the output list is written to the outputs file.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using TasGenComm.TasFiles;
using TasGenComm;

namespace TasGenOpt.TabControls.tcScripting.tcVariables
{
    /// <summary>
    /// Interaction logic for ctrlTasOutputs.xaml
    /// </summary>
    public partial class ctrlTasOutputs : UserControl
    {
        TasGenCommSettings _settings = TasGenCommSettings.Default;
        private TasFileManager _fileManager;
        private DocumentViewModel _viewModel;
        private ContextMenu _rightClickMenu;
        public ContextMenu RightClickMenu
        {
            get { return _rightClickMenu; }
            set { _rightClickMenu = value; }
        }
        public ctrlTasOutputs()
        {
            InitializeComponent();
            initContextMenu();
            subscribeEvents();
        }

        private void subscribeEvents()
        {
            this.LostFocus += focusLostHandler;
        }

        private void focusLostHandler(object sender, RoutedEventArgs e)
        {
            // LostFocus bubbles, so this also runs when focus leaves a child element. It writes a
            // ToList copy of the current collection.
            TasVariableIO.WriteTasOutputs(this._viewModel.VariableManager.pathTasOutputFile, this._viewModel.VariableManager.TasOutputs.ToList());
        }

        /// <summary>
        /// The menu handlers and focusLostHandler all read _viewModel, so this must be called
        /// before the control is used.
        /// </summary>
        public void initialise(DocumentViewModel model, TasFileManager m)
        {
            this._TasOutbx.DataContext = model.VariableManager;

            _fileManager = m;
            _viewModel = model;
        }

        private void initContextMenu()
        {
            RightClickMenu = new ContextMenu();
            MenuItem addItem = new MenuItem();
            addItem.Header = "Add";
            addItem.Click += AddTasOutput;
            RightClickMenu.Items.Add(addItem);
            MenuItem insertReferenceItem = new MenuItem();
            insertReferenceItem.Header = "Insert Reference";
            insertReferenceItem.Click += InsertReferenceEventHandler;
            RightClickMenu.Items.Add(insertReferenceItem);
            MenuItem deleteMenuItem = new MenuItem();
            deleteMenuItem.Header = "Delete";
            deleteMenuItem.Click += DeleteTasOutput;
            RightClickMenu.Items.Add(deleteMenuItem);

            _TasOutbx.ContextMenu = RightClickMenu;
        }

        private void AddTasOutput(object sender, RoutedEventArgs e)
        {
            AddTasOutputWindow win = new AddTasOutputWindow();
            win.WindowStartupLocation = WindowStartupLocation.CenterScreen;

            win.ShowDialog();
            string name = win.InputText;
            // A null name, e.g. when the dialog closes without InputText being set, adds nothing;
            // a name already in the list is ignored.
            if (name != null)
            {
                if (!this._viewModel.VariableManager.TasOutputs.Contains(name))
                {
                    this._viewModel.VariableManager.TasOutputs.Add(name);
                }

            }
        }

        private void DeleteTasOutput(object sender, RoutedEventArgs e)
        {
            // The cost-function output must stay in the list, so deleting it is refused with a
            // message.
            if (SelectedVarName == _settings.CostFunctionName)
            {
                MessageBox.Show("This variable cannot be deleted, and must always be set");
                return;
            }

            // With nothing selected the name is null, and Remove finds nothing to drop.
            this._viewModel.VariableManager.TasOutputs.Remove(SelectedVarName);
        }

        void InsertReferenceEventHandler(object sender, RoutedEventArgs e)
        {
            // The name is null when nothing is selected, and subscribers receive it unchanged.
            SetOutputValueRequest?.Invoke(SelectedVarName);
        }

        public delegate void SetOutputValueEventHandler(string name);
        public event SetOutputValueEventHandler SetOutputValueRequest;

        private String SelectedVarName
        {
            get
            {
                // The as cast yields null when nothing is selected or the selected item is not a
                // string.
                return _TasOutbx.SelectedItem as string;
            }
        }
    }

}
