using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;
using System.Windows;
using System.Windows.Documents;
using System.Windows.Shapes;
using TasGenComm.RefImportManager;
using TasGenComm.TasFiles;
using TasGenComm;

namespace TasGenOpt.TabControls.tcScripting
{
    /// <summary>
    /// Interaction logic for ctrlList.xaml
    /// </summary>
    public partial class ctrlList : UserControl
    {
        /// <summary>
        /// Raised only by code outside this file.
        /// </summary>
        public delegate void ItemRemovedHandler(object item);
        public event ItemRemovedHandler ItemRemoved;

        public delegate void ItemAddedHandler(object item,RefImportType type);
        public event ItemAddedHandler ItemAdded;


        ctrlListViewDisplayOption _displayMode;
        TasFileManager _fileManager;

        public ctrlList()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Initialise control with disired items.
        /// Also specify settings that the view control should general toolbar and behaviours from. 
        /// e.g. i we are display a list continaing TAS files, the control should automatically add
        /// a button for adding items, which launches a file picker etc.. 
        /// </summary>
        public void Initialise(List<ListViewItem> items, ctrlListViewDisplayOption option, TasFileManager FileMan)
        {
            _displayMode = option;
            _fileManager = FileMan;
            foreach (var item in items)
            {
                this._ListView.Items.Add(item);
            }

        }


        private void btnAdd_Clicked(object sender, RoutedEventArgs e)
        {


            // Only References mode can add items; every other mode throws.
            switch (_displayMode)
            {
                case ctrlListViewDisplayOption.Imports:
                    throw new NotImplementedException();
                case ctrlListViewDisplayOption.References:
                    addRefDialog();
                    break;
                default:
                    throw new NotImplementedException();
            }


        }

        private void addRefDialog()
        {
            // Configure open file dialog box
            Microsoft.Win32.OpenFileDialog dlg = new Microsoft.Win32.OpenFileDialog();
            dlg.Filter = "TLB|*.tlb|DLL|*.dll"; // Filter files by extension
            bool? result = dlg.ShowDialog();

            // Process open file dialog box results
            if (result == true)
            {
                var path = dlg.FileName;
                // A file in the same folder as the one holding the file manager's directory path
                // is stored as a bare file name with Relative type; any other file keeps its full
                // path with Absolute type.
                if (String.Compare(System.IO.Path.GetDirectoryName(path), System.IO.Path.GetDirectoryName(_fileManager.DirectoryPath)) == 0)
                {
                    var filename = System.IO.Path.GetFileName(path);
                    var lstItemRelative = new ListViewItem { Content = filename };
                    this._ListView.Items.Add(lstItemRelative);
                    RaiseAddedEvent(filename,RefImportType.LibNamesCurFolder);


                }
                else
                {
                    var lstItem = new ListViewItem { Content = path };
                    this._ListView.Items.Add(lstItem);
                    RaiseAddedEvent(path, RefImportType.AdditionalFromFile);
                }

            }
        }


        /// <summary>
        /// Raised only after the item is already in the list, so handlers see the list with it.
        /// </summary>
        private void RaiseAddedEvent(object item, RefImportType type)
        {
            if (ItemAdded!=null)
            {
                ItemAdded(item, type);
            }
        }
    }
}
