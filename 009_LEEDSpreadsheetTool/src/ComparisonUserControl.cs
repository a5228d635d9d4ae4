/*
 * Shows a checkable tree of output categories as a wizard page and, when the page is validated,
 * writes the checked categories to a workbook. On load, addColumns builds the single column and
 * the tree model, then one parent node is added per category and all are ticked. Validate locks
 * the wizard and this page, runs writeValuesToSheet on a background task while pumping messages,
 * then unlocks. Progress messages from the writer reach lblProgressMessages through
 * excelWriter_MessageLogged. initComparisonUserControl must supply the import controller before
 * Validate, and the Wizard constructor must be used so lockUnlockControls has a wizard to call.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Forms;
using EDSL.Controls;
using EDSL.Controls.Tree;
using EDSL.Controls.Tree.NodeControls;

namespace LEEDSpreadsheetTool
{
    public partial class ComparisonUserControl : PnlBase
    {
        #region Fields

        private TreeModel activeTreeModel;
        private TasImportController importController;
        
        /// <summary>
        /// Filled from the writer once writing finishes; it stays null until a write gets that far,
        /// and getSummaryStrings returns it as is.
        /// </summary>
        private string[] summaryStrings;

        Wizard wizard = null;

        #endregion Fields

        #region Methods


        public ComparisonUserControl()
        {
            InitializeComponent();
            lblProgressMessages.Text = "";
        }

        /// <summary>
        /// Use this constructor for wizard pages: lockUnlockControls calls into wizard, which the
        /// parameterless constructor leaves null.
        /// </summary>
        public ComparisonUserControl(Wizard wizard) : this()
        {
            this.wizard = wizard;
        }

        /// <summary>
        /// Must be called before Validate, since writeValuesToSheet hands this controller to
        /// WorksheetInput.
        /// </summary>
        public void initComparisonUserControl(TasImportController importControl)
        {
            this.importController = importControl;
        }

        private void ConflictsForm_Load(object sender, EventArgs e)
        {   
            // Columns must come first because addColumns is where activeTreeModel is created, and
            // addParentToTreeViewAdv adds nodes to that model.
            addColumns(new string[] { ""});

            foreach (string category in OutputOptions.outputOptionsArray)
            {
                addParentToTreeViewAdv(new string[] { category});
            }

            // Passing false ticks every category, so all output is selected by default.
            checkAll(false);
        }

        private void addParentToTreeViewAdv(string[] strIn)
        {
            DisplayParent parent = new DisplayParent(strIn);
            activeTreeModel.Nodes.Add(parent);
            treeViewAdv1.Model = activeTreeModel;
        }

        /// <summary>
        /// For each name, makes a column 150 wide with a read-only text box bound by position to
        /// Item1, Item2 and so on; only the first column also gets an editable check box bound to
        /// CheckedState. For the single empty name used on load, that gives one untitled column
        /// showing Item1 beside the check box.
        /// </summary>
        private void addColumns(string[] stringArray)
        {   
            for (int i = 0; i < stringArray.Length; i++)
            {
                TreeColumn col = new TreeColumn(stringArray[i], 150);

                NodeTextBox nodeTb = new NodeTextBox();

                nodeTb.EditEnabled = false;
                nodeTb.Trimming = StringTrimming.EllipsisCharacter;
                nodeTb.ParentColumn = col;
                nodeTb.DataPropertyName = "Item" + (i+1);

                if (i == 0)
                {  
                    NodeCheckBox nodeCheckBox1 = new NodeCheckBox();

                    nodeCheckBox1.EditEnabled = true;
                    nodeCheckBox1.ParentColumn = col;
                    nodeCheckBox1.DataPropertyName = "CheckedState"; 

                    treeViewAdv1.NodeControls.Add(nodeCheckBox1);
                }

                treeViewAdv1.NodeControls.Add(nodeTb);
                treeViewAdv1.Columns.Add(col);         
            }

            // The model is created only once, so calling this again adds columns without replacing
            // nodes already in the model.
            if (activeTreeModel == null)
            {
                activeTreeModel = new TreeModel();
            }
        }

        public override bool Validate()
        {
            lockUnlockControls(false);

            bool success = false;
            // success is set inside the task and read only after IsCompleted turns true, so the
            // wait loop below is the hand-off between threads.
            Task t = new Task(() =>
            {
                success = writeValuesToSheet();
            });
            t.Start();

            // Pumping messages while waiting keeps the form painting and lets the Invoke in
            // excelWriter_MessageLogged run. Without DoEvents the UI thread would stay in this
            // loop while the task thread waits on Invoke, and neither would finish.
            while (!t.IsCompleted)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(150);
            }

            // A write that threw leaves success false; its error is shown, as "No data selected." is.
            if (t.IsFaulted)
            {
                MessageBox.Show(t.Exception.InnerException.Message);
            }

            lockUnlockControls(true);
            return success;
        }

        /// <summary>
        /// false locks the wizard's controls and disables the button and the tree; true reverses
        /// both.
        /// </summary>
        private void lockUnlockControls(bool enable)
        {
            if (!enable)
            {
                wizard.wizardForm1.LockControls();
            }
            else
            {
                wizard.wizardForm1.UnlockControls();
            }

            btnAllNone.Enabled = enable;
            treeViewAdv1.Enabled = enable;
        }

        private bool writeValuesToSheet()
        {   
            //get output options selected in wizard
            List<string> options = new List<string>();
            // Collects the Item1 text of each checked top-level category; nodes that are not
            // DisplayParent are skipped.
            foreach (Node n in activeTreeModel.Nodes)
            {
                DisplayParent parent = n as DisplayParent;

                if (parent != null && parent.CheckedState == System.Windows.Forms.CheckState.Checked)
                {
                    options.Add(parent.Item1);
                }
            }

            //one should probably be checked too...
            if(options.Count == 0)
            {
                MessageBox.Show("No data selected.");
                return false;
            }

            WorksheetInput writer = new WorksheetInput(importController);
            writer.MessageLogged += new MessageLoggedEventHandler(excelWriter_MessageLogged);

            // An exception thrown while writing still unlocks the screen, closes the workbook
            // unsaved and quits the spreadsheet application.
            try
            {
                // The inner finally unlocks the screen even if writing throws. The summary is read
                // and the book saved only after a write that returns normally.
                writer.lockScreen();
                try
                {
                    writer.writeCheckedTopics(options);
                }
                finally
                {
                    writer.unlockScreen();
                }

                summaryStrings = writer.getSummaryStrings();

                Misc.TheBook.Save();
            }
            finally
            {
                Misc.TheBook.Close();
                Misc.ExcelApp.Quit();
            }

            ////remove unused excel processes
            var excelProcesses = System.Diagnostics.Process
                           .GetProcessesByName("EXCEL")
                           .Select(p => p);

            // Ends each process named EXCEL whose main window title is empty, which covers
            // instances running without a visible window.
            foreach (var p in excelProcesses)
            {
                if (p.MainWindowTitle == "")
                {
                    p.Kill();
                }
            }

            // Opens the destination file with whatever the shell associates with it, after the
            // workbook has been saved and closed above.
            System.Diagnostics.Process.Start(Misc.destinationPath);
            
            return true;
        }

        /// <summary>
        /// Raised by the writer on the task thread, so the label is set through Invoke whenever the
        /// call arrives off the UI thread.
        /// </summary>
        private void excelWriter_MessageLogged(string message)
        {
            if (lblProgressMessages.InvokeRequired)
            {
                this.lblProgressMessages.Invoke(new MethodInvoker(delegate ()
                {
                    this.lblProgressMessages.Text = message;
                }));
            }
            else
            {
                this.lblProgressMessages.Text = message;
            }

        }

        public string[] getSummaryStrings()
        {
            return summaryStrings;
        }

        /// <summary>
        /// Works as a toggle: if every category is already ticked (or there are none), all are
        /// unticked; otherwise all are ticked. With three categories and two ticked, check becomes
        /// false and all three end up Checked.
        /// </summary>
        private void btnAllNone_Click(object sender, EventArgs e)
        {
            bool check = true;
            foreach (Node n in activeTreeModel.Nodes)
            {
                if(check == false)
                {
                    break;
                }
                DisplayParent parent = n as DisplayParent;

                if(parent != null && parent.CheckedState != System.Windows.Forms.CheckState.Checked)
                {
                    check = false;
                    break;
                }
            }
            
            foreach(Node n in activeTreeModel.Nodes)
            {
                DisplayParent parent = n as DisplayParent;

                if (parent != null)
                {
                    if (check)
                    {
                        parent.CheckedState = System.Windows.Forms.CheckState.Unchecked;
                    }
                    else
                    {
                        parent.CheckedState = System.Windows.Forms.CheckState.Checked;
                    }
                }
            }
            // checkAll applies the same state again and then repaints, so the tree shows the
            // change.
            checkAll(check);
        }

        /// <summary>
        /// untick true sets every category to Unchecked, and false sets every one to Checked.
        /// </summary>
        private void checkAll(bool untick)
        {
            foreach (Node n in activeTreeModel.Nodes)
            {
                DisplayParent parent = n as DisplayParent;

                if (parent != null)
                {
                    if (untick)
                    {
                        parent.CheckedState = System.Windows.Forms.CheckState.Unchecked;
                    }
                    else
                    {
                        parent.CheckedState = System.Windows.Forms.CheckState.Checked;
                    }
                }
            }
            this.Refresh();
        }

        #endregion Methods
    }
}
