/*
 * User control that edits a document's optimisation variables in a grid with a right-click menu.
 * initialise must run before use: it binds the grid to the variable manager, which variableManager
 * reads back from the data context, and supplies the file manager whose directory holds the saved
 * files. Add and Delete change the collection and then save at once. Every loss of focus also
 * saves, writing both the variable file and a template file built from the same variables. Insert
 * Reference passes the selected variable to VariableInsertRequest subscribers.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Shapes;
using TasGenComm.TasFiles;
using TasGenComm;
using System.IO;
using System.Collections;

namespace TasGenOpt.TabControls.tcScripting.tcVariables
{
    /// <summary>
    /// Interaction logic for ctrlVariables2.xaml
    /// </summary>
    public partial class ctrlVariables2 : UserControl
    {
        ContextMenu _rightClickMenu;
        public ContextMenu RightClickMenu
        {
            get { return _rightClickMenu; }
            set { _rightClickMenu = value; }
        }
        private TasFileManager _fileManager;
        public ctrlVariables2()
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
            // Each write takes its own ToList copy of the current variables. Add and Delete call
            // this method with null arguments, since neither argument is read.
            TasVariableIO.WriteVariables(VariableFilePath, this.variableManager.Variables.ToList());
            TasVariableIO.WriteAsTemplateFile(TemplateFilePath, this.variableManager.Variables.ToList());
        }

        /// <summary>
        /// The path is computed again on each access from the file manager's directory, so it
        /// follows whatever initialise supplied.
        /// </summary>
        private String VariableFilePath
        {
            get
            {
                TasGenCommSettings settings = TasGenCommSettings.Default;
                return System.IO.Path.Combine(_fileManager.DirectoryPath, settings.VariableFileName);
            }
        }

        private String TemplateFilePath
        {
            get
            {
                TasGenCommSettings settings = TasGenCommSettings.Default;
                return System.IO.Path.Combine(_fileManager.DirectoryPath, settings.TemplateFileName);
            }
        }

        private void initContextMenu()
        {
            RightClickMenu = new ContextMenu();
            MenuItem addVariableItem = new MenuItem();
            addVariableItem.Header = "Add";
            addVariableItem.Click += AddVariableClickedEventHandler;
            RightClickMenu.Items.Add(addVariableItem);
            MenuItem insertReferenceItem = new MenuItem();
            insertReferenceItem.Header = "Insert Reference";
            insertReferenceItem.Click += InsertReferenceEventHandler;
            RightClickMenu.Items.Add(insertReferenceItem);
            MenuItem deleteMenuItem = new MenuItem();
            deleteMenuItem.Header = "Delete";
            deleteMenuItem.Click += DeleteVariableClickedHandler;
            RightClickMenu.Items.Add(deleteMenuItem);

            _VariableGrid.ContextMenu = RightClickMenu;
        }

        public delegate void VariableInsertRequestHandler(TasVariable f);
        public event VariableInsertRequestHandler VariableInsertRequest;

        void InsertReferenceEventHandler(object sender, RoutedEventArgs e)
        {
            TasVariable var = _VariableGrid.SelectedItem as TasVariable;

            // Nothing is raised when the grid has no selection or when the selected row is not a
            // TasVariable.
            if (var == null) { return; }

            VariableInsertRequest?.Invoke(var);
        }

        /*
         *Delete
         */
        private void DeleteVariableClickedHandler(object sender, RoutedEventArgs e)
        {
            IEnumerable<TasVariable> vs = _VariableGrid.SelectedItems.Cast<TasVariable>();

            if (vs == null) { return; }

            // Selected rows are copied first because removing items from the bound collection
            // changes the grid's selection, and that would change the sequence while it is being
            // enumerated.
            List<TasVariable> toDelete = new List<TasVariable>();
            foreach(var v in vs)
            {
                toDelete.Add(v);
            }

            foreach(var v in toDelete)
            {
                this.variableManager.Variables.Remove(v);
            }

            // Saves straight away so the files match the grid without waiting for focus to leave.
            focusLostHandler(null, null);
        }

        /*
         *Add 
         */
        private void AddVariableClickedEventHandler(object sender, RoutedEventArgs e)
        {
            // New variables start with the values 1.0, 0.0, 10.0 and 1.0, in the order the
            // TasVariable constructor takes them.
            this.variableManager.Variables.Add(new TasVariable(getUniqueVarName(), 1.0, 0.0, 10.0, 1.0));
            focusLostHandler(null, null);
        }

        public void initialise(DocumentViewModel model, TasFileManager m)
        {
            _VariableGrid.DataContext = model.VariableManager;
            _fileManager = m;
        }

        private String getUniqueVarName()
        {
            return "var" + 1;

        }

        /// <summary>
        /// Reads the manager back from the grid's data context, so it is null until initialise
        /// runs.
        /// </summary>
        public tasVariableManager variableManager
        {
            get { return (tasVariableManager)_VariableGrid.DataContext; }
        }
    }
}
