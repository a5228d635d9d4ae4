/*
 * A four-page wizard form that steps through introduction, data import, comparison and summary
 * panels. Each page is filled with its panel only when it is reached: the Next handler validates
 * the current panel, then calls InitPage with the current or the next page. Data flows forward
 * between pages. The import panel's controller is handed to the comparison panel, and the
 * comparison panel's summary strings are handed to the summary panel. Panels can lock, unlock or
 * change the wizard buttons through a request event.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;

namespace LEEDSpreadsheetTool
{
    public class Wizard : Form
    {
        private System.ComponentModel.IContainer components = null;

        private EDSL.Controls.Wizard.WizardPageBase wizardPageBase2;
        private EDSL.Controls.Wizard.WizardPageBase wizardPageBase3;
        private EDSL.Controls.Wizard.WizardPageBase wizardPageBase4;
        private EDSL.Controls.Wizard.WizardPageBase wizardPageBase1;

        /*a hack to make sure that the toolbar state is remembered when added back onto the page*/

        private EDSL.Controls.Wizard.WizardForm.TWizardsButtons buttonsField = (EDSL.Controls.Wizard.WizardForm.TWizardsButtons)2;

        /*panels that correspond to the actual form content*/

        public List<PnlBase> wizardControls;

        /// <summary>
        /// The page host; pages 0 to 3 inside it line up by index with the panels in
        /// wizardControls.
        /// </summary>
        public EDSL.Controls.Wizard.WizardForm wizardForm1;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the four pages with indexes 0 to 3, and only the last page is marked as the
        /// finish page.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Wizard));
            this.wizardForm1 = new EDSL.Controls.Wizard.WizardForm();
            this.wizardPageBase1 = new EDSL.Controls.Wizard.WizardPageBase();
            this.wizardPageBase2 = new EDSL.Controls.Wizard.WizardPageBase();
            this.wizardPageBase3 = new EDSL.Controls.Wizard.WizardPageBase();
            this.wizardPageBase4 = new EDSL.Controls.Wizard.WizardPageBase();
            this.SuspendLayout();
            // 
            // wizardForm1
            // 
            this.wizardForm1.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom)
                | AnchorStyles.Left)
                | AnchorStyles.Right)));
            this.wizardForm1.Location = new System.Drawing.Point(1, 1);
            this.wizardForm1.Name = "wizardForm1";
            this.wizardForm1.PageIndex = 0;
            this.wizardForm1.Pages.AddRange(new EDSL.Controls.Wizard.WizardPageBase[] {
                this.wizardPageBase1,
                this.wizardPageBase2,
                this.wizardPageBase3,
                this.wizardPageBase4});
            this.wizardForm1.Size = new System.Drawing.Size(780, 498);
            this.wizardForm1.TabIndex = 0;
            // 
            // wizardPageBase1
            // 
            this.wizardPageBase1.Description = null;
            this.wizardPageBase1.Dock = DockStyle.Fill;
            this.wizardPageBase1.Index = 0;
            this.wizardPageBase1.Location = new System.Drawing.Point(0, 0);
            this.wizardPageBase1.Name = "wizardPageBase1";
            this.wizardPageBase1.Size = new System.Drawing.Size(764, 387);
            this.wizardPageBase1.TabIndex = 0;
            this.wizardPageBase1.Title = null;
            this.wizardPageBase1.WizardPageParent = this.wizardForm1;
            // 
            // wizardPageBase2
            // 
            this.wizardPageBase2.Description = null;
            this.wizardPageBase2.Dock = DockStyle.Fill;
            this.wizardPageBase2.Index = 1;
            this.wizardPageBase2.Location = new System.Drawing.Point(0, 0);
            this.wizardPageBase2.Name = "wizardPageBase2";
            this.wizardPageBase2.Size = new System.Drawing.Size(764, 387);
            this.wizardPageBase2.TabIndex = 0;
            this.wizardPageBase2.Title = null;
            this.wizardPageBase2.WizardPageParent = this.wizardForm1;
            // 
            // wizardPageBase3
            // 
            this.wizardPageBase3.Description = null;
            this.wizardPageBase3.Dock = DockStyle.Fill;
            this.wizardPageBase3.Index = 2;
            this.wizardPageBase3.Location = new System.Drawing.Point(0, 0);
            this.wizardPageBase3.Name = "wizardPageBase3";
            this.wizardPageBase3.Size = new System.Drawing.Size(764, 387);
            this.wizardPageBase3.TabIndex = 0;
            this.wizardPageBase3.Title = null;
            this.wizardPageBase3.WizardPageParent = this.wizardForm1;
            // 
            // wizardPageBase4
            // 
            this.wizardPageBase4.Description = null;
            this.wizardPageBase4.Dock = DockStyle.Fill;
            this.wizardPageBase4.FinishPage = true;
            this.wizardPageBase4.Index = 3;
            this.wizardPageBase4.Location = new System.Drawing.Point(0, 0);
            this.wizardPageBase4.Name = "wizardPageBase4";
            this.wizardPageBase4.Size = new System.Drawing.Size(836, 387);
            this.wizardPageBase4.TabIndex = 0;
            this.wizardPageBase4.Title = null;
            this.wizardPageBase4.WizardPageParent = this.wizardForm1;
            // 
            // Wizard
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(784, 511);
            this.Controls.Add(this.wizardForm1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(600, 500);
            this.Name = "Wizard";
            this.Text = "WizardForm";
            this.ResumeLayout(false);
        }

        //The constructor for the form controller
        public Wizard()
        {
            
            InitializeComponent();
            // The order of this list must match the page indexes, because the handlers below pick
            // panels and cast them by position.
            wizardControls = new List<PnlBase> { new IntroductionUserControl(),
                new ImportUserControl(this), new ComparisonUserControl(this), new SummaryUserControl() };

            foreach (PnlBase pnl in wizardControls)
            {
                // One shared handler serves every panel, so any panel can change the wizard
                // buttons.
                pnl.ButtonChangeRequestEvent += new PnlBase.ButtonRequestChangeEventHandler(pnl_ButtonChangeRequestEvent);
            }

            //Initialize the titles
            this.Text = "Tas LEED Spreadsheet Tool";
            wizardPageBase1.Title = "Title";
            wizardPageBase1.Description = "Description";

            //associate the event handlers being surfaced from the wizard api
            wizardForm1.Help += new EventHandler(this.HelpButtonPressedEventHandler);
            wizardForm1.Next += new EDSL.Controls.Wizard.WizardForm.WizardNextEventHandler(this.NextButtonPressedEventHandler);
            wizardForm1.Finish += new EDSL.Controls.Wizard.WizardForm.WizardNextEventHandler(this.FinishButtonPressedEventHandler);

            // The back and help buttons start locked; panels can change the button state later
            // through their request events.
            wizardForm1.LockBackBtn();
            wizardForm1.LockHelpBtn();

            //Set the starting Page for the tool
            InitPage(wizardForm1.Pages[0]);
        }

        private void HelpButtonPressedEventHandler(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Validates the panel behind the page being left. A failed validation or any exception
        /// sets Step to 0, which keeps the user on the current page.
        /// </summary>
        private void NextButtonPressedEventHandler(object sender, EDSL.Controls.Wizard.WizardForm.EventNextArgs e)
        {
            try
            {
                //if the user control is being displayed on the current index, validation issues mean step back

                if (!(wizardControls[e.CurrentPage.Index].Validate()))
                {
                    e.Step = 0;    // step back

                    // The message only appears when validation fails on the import page (index 1).
                    if (e.CurrentPage.Index == 1) // data import page index
                    {
                        MessageBox.Show("No data has been imported yet. Please ensure you have selected a valid " +
                            ".npo file and pressed the \"Import Data\" button.", "Cannot proceed without importing data.", 
                            MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }

            }

            catch (Exception)
            {
                e.Step = 0;
            }

            // With Step at 0 this runs InitPage on the current page again, so that page's panel is
            // added back to it.
            InitPage(wizardForm1.Pages[e.CurrentPage.Index + e.Step]);

        }

        /// <summary>
        /// Finish only closes the form; nothing is saved here.
        /// </summary>
        private void FinishButtonPressedEventHandler(object sender, EDSL.Controls.Wizard.WizardForm.EventNextArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// A request either replaces the whole button set (IsLockUnlock false) or applies one lock
        /// action.
        /// </summary>
        private void pnl_ButtonChangeRequestEvent(object sender, ButtonChangeRequestEventArgs e)
        {
            //different flags in the args can be passed to allow one consistent method to lock buttons

            if (!(e.IsLockUnlock))
            {
                buttonsField = e.Buttons;
                // The button set goes through Invoke so the control is changed on the thread that
                // owns the form, which lets a panel raise this request from another thread.
                this.Invoke((MethodInvoker)delegate { this.wizardForm1.WizardButtons = buttonsField; });
            }

            else
            {
                switch (e.ButtonState)
                {
                    case wzdBtnState.btn_lock:

                        wizardForm1.LockControls();
                        break;

                    case wzdBtnState.btn_unlock:
                        wizardForm1.UnlockControls(); 
                        break;

                    case wzdBtnState.btn_lock_back:
                        wizardForm1.LockBackBtn();
                        break;

                    // Any lock state without a case here throws from inside the event raised by
                    // the panel.
                    default: throw new System.NotImplementedException();
                }
            }

        }

        //init the page just before the user continues so that the active user control can be referenced
        private void InitPage(EDSL.Controls.Wizard.WizardPageBase page)
        {
            // The help button is turned off again for every page that is shown.
            page.HelpAvailable = false;

            int index = page.Index;

            TasImportController temp;
            switch (index)
            {
                
                case 0:

                    this.wizardPageBase1.Title = "Tas LEED Spreadsheet Tool";

                    this.wizardPageBase1.Description = "On this page, you can select a 90.1 studio file for your project, this then links" +
                        " to all of the relevant source files to extract data from.";

                    //Get the panel then dock it into the page

                    PnlBase controllerPanel = wizardControls[0];
                    wizardPageBase1.Controls.Add(controllerPanel);

                    controllerPanel.Dock = DockStyle.Fill;

                    break;

                case 1:

                    wizardPageBase2.Title = "Data Import";

                    wizardPageBase2.Description = "On this page, you can select a 90.1 studio file for your project, this then links" +
                        " to all of the relevant source files to extract data from.";

                    controllerPanel = wizardControls[1];
                    wizardPageBase2.Controls.Add(controllerPanel);

                    controllerPanel.Dock = DockStyle.Fill;

                    break;

                // Page 2 can only work after the import page has validated, because it takes the
                // import controller from panel 1 and sets up panel 2 with it.
                case 2:

                    wizardPageBase3.Title = "Data Output";

                    wizardPageBase3.Description = "Use the checkboxes on this page to select which types of data will be written to the workbook.";

                    //need to initialise the comparison page as its initialisation event depends on information 
                    //being saved to the import panel

                    temp = ((ImportUserControl)wizardControls[1]).getTasImportController();
                    
                    ((ComparisonUserControl)wizardControls[2]).initComparisonUserControl(temp);

                    controllerPanel = wizardControls[2];
                    wizardPageBase3.Controls.Add(controllerPanel);
                    controllerPanel.Dock = DockStyle.Fill;

                    break;

                // The summary strings are read from the comparison panel at the moment Next is
                // pressed, so they reflect the choices made on page 2.
                case 3:

                    wizardPageBase4.Title = "Summary";

                    wizardPageBase4.Description = "This page contains a summary of the information that has been writen to the Leed Minimum Energy Performance Calculator.";

                    //need to initialise the summary page as its initialisation event depends on information 
                    //being saved to the comparison panel, and then use a method to get the values being pulled from npo

                    string[] summaryStudyValues = ((ComparisonUserControl)wizardControls[2]).getSummaryStrings();

                    ((SummaryUserControl)wizardControls[3]).setSummaryStrings(summaryStudyValues);

                    controllerPanel = wizardControls[3];
                    wizardPageBase4.Controls.Add(controllerPanel);
                    controllerPanel.Dock = DockStyle.Fill;

                    break;

                // Indexes outside 0 to 3 show the page without adding any panel to it.
                default:
                    break;
            }
        }
    }
}
