/*
 * Shows paste errors and warnings in a tree, grouping each issue under an "Errors (n)" or
 * "Warnings (n)" parent node; the OK button closes the form.
 */
#region Using Directives
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using LEEDSpreadsheetTool;

using EDSL.Controls.Tree;
#endregion

namespace LEEDSpreadsheetTool
{
    public partial class ErrForm : Form
    {
        #region Properties
    	TreeModel errorModel = new TreeModel();
        #endregion
        
        #region Construction

        public ErrForm()
        {
            InitializeComponent();
            // Runs after InitializeComponent so that these texts replace the designer's button,
            // title, header and label texts.
            this.loadResourceStrings();
        }

        /// <summary>
        /// The counts in the group titles come from errorList before grouping, so they match the
        /// number of nodes placed under each parent.
        /// </summary>
        public ErrForm(List<ErrNodes> errorList) : this()
        {
            //load the data onto the tree

			var warnings = new ErrNodes(null,
				IssueType.Warning, "Warnings (" + errorList.Count( x => x.IssueType == IssueType.Warning) + ")", null);
			var errors = new ErrNodes(null,
				IssueType.Error, "Errors (" + errorList.Count( x => x.IssueType == IssueType.Error) + ")", null);

        	tvwErrors.Model = errorModel;

            // Issue types other than Warning and Error go into neither group and are not shown.
            foreach (ErrNodes node in errorList)
            {
				switch (node.IssueType)
				{
					case IssueType.Warning:
						warnings.Nodes.Add(node);
						break;
					case IssueType.Error:
						errors.Nodes.Add(node);
						break;
				}
            }
            
            // Errors and warnings are grouped under parent nodes that say
            // "Errors (x)" and "Warnings (x)", where x is the number of issues.

            if (errors.Nodes.Count > 0)
            {
            	// Errors are added before warnings so they appear first, and a group with no
            	// issues is left out.
            	errorModel.Nodes.Add(errors);
            }
            
            if (warnings.Nodes.Count > 0)            
            {
            	errorModel.Nodes.Add(warnings);
            }
        }

        #endregion

        #region Methods

        private void btnOK_Click(object sender, EventArgs e)
        {
            this.Close();
        }
        
        /// <summary>
        /// This function loads the correct strings into the control's text box.
        /// </summary>
        private void loadResourceStrings()
        {
            btnOK.Text = "Ok";
            this.Text = "Errors and Warnings";
            // Column 0 holds the icon and keeps its empty header.
            tvwErrors.Columns[1].Header = "Summary";
            tvwErrors.Columns[2].Header = "Location";
            tvwErrors.Columns[3].Header = "Details";
            lblErrorExplan.Text = "Commonly occurring warnings and errors will appear in this box.";
        }

        #endregion
    }
}
