using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using TM59Wizard.Data;
using TM59Wizard.Other;
using TM59Wizard.Panels;
using TM59Wizard.WzdEventArgs;

namespace TM59Wizard
{
    public partial class frmHost : Form
    {
        private bool loadedReoGridData;

        /// <summary>
        /// Keys must equal the wizard page Index, since Next looks up the panel by the current
        /// page's Index. Key 0 is a plain pnlBase for the welcome page so that lookup succeeds
        /// there.
        /// </summary>
        public Dictionary<int, pnlBase> wizardControls;
        public frmHost()
        {
            InitializeComponent();

            //Setup wizard pages with panel controls
            wizardControls = new Dictionary<int, pnlBase>();
            wizardControls.Add(0, new pnlBase());
            wizardControls.Add(1, new pnlGainsSetup());
            wizardControls.Add(2, new pnlOptions());
            wizardControls.Add(3, new pnlCreationandSimulation());
            wizardControls.Add(4, new pnlReports());

            //Add an event handler to the panels so that they can change the buttons on the wizard form
            foreach (var item in wizardControls.Values)
                item.ButtonChangeRequestEvent += pnl_ButtonChangeRequestEvent;

            //Text changes
            Text = RM.GetString("frmHost_Text");
            // Resource strings replace the designer's fixed text, so they must be set after
            // InitializeComponent.
            pgWelcome.Title = RM.GetString("pgWelcome_Title");
            pgWelcome.Description2 = RM.GetString("pgWelcome_Description2");

            //Help buttons pressed
            wzdTM59.Help += HelpButtonPressedEventHandler;

        }

        private void HelpButtonPressedEventHandler(object sender, EventArgs e)
        {
            // The help file is looked for next to the executing assembly, which is the DLL's
            // folder when launched through COM. If the file is missing, Help does nothing.
            string path = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "TM59Wizard.chm");
            if (File.Exists(path))
                Process.Start(path);
        }

        private void wzdTM59_Next(object sender, EDSL.Controls.Wizard.WizardForm.EventNextArgs e)
        {
            //Check for validity
            try
            {
                // The produceReports check below runs only when validation passes, and then sets
                // its own Step.
                if (!wizardControls[e.CurrentPage.Index].Validate())
                    e.Step = 0; //Stay on page
                //If don't make reports, the navigation shouldn't go to "Reports" page. Skip them and GO on "Simulation and Reporting"
                else if (e.CurrentPage == pgCreationAndSimulation && !DataStorage.optionsArgs.produceReports)
                    e.Step = 2;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message.ToString(), RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                // With Step 0 the InitPage call below runs again for the current page, so its
                // Initialise is repeated.
                e.Step = 0;
            }
            //This next bit is a little complex. Basically, we need to initialise pages only when they are required.
            // This is because if you initialise controls on a form that is not being shown then they simply don't appear.
            // with wizard forms there is never a "change page" event that is triggered so the main form cannot trigger the controls 
            // to load. So, once we are on the next page, we initialise the page that we are going to (i.e. the next page)

            InitPage(wzdTM59.Pages[e.CurrentPage.Index + e.Step]); //e.Step contains the offset of the page to move to, so the sum is the index of the page that we should load/initialize
        }
        /// <summary>
        /// Runs for the page being moved to. Re-adding a panel that is already a child of that page
        /// only keeps it there, so repeat visits are harmless.
        /// </summary>
        private void InitPage(EDSL.Controls.Wizard.WizardPageBase page)
        {
            page.HelpAvailable = true; //Enable Help Button
            switch (page.Index)
            {
                
                case 1: //Gains setup
                    pgGainsSetup.Title = RM.GetString("pgGainsSetup_Title");
                    pgGainsSetup.Description = RM.GetString("pgGainsSetup_Description");
                    pnlBase pnlgainssetup = wizardControls[1];
                    pnlPgGainsSetup.Controls.Add(pnlgainssetup);
                    pnlgainssetup.Dock = DockStyle.Fill; //Dock the control
                    // The grid is initialised only on the first visit. Later visits reuse what it
                    // already holds.
                    if (!loadedReoGridData)
                    {
                        pnlgainssetup.Initialise(); //Initialise the Reo grid
                        loadedReoGridData = true;
                    }
                    break;
                case 2: //Options
                    pgOptions.Title = RM.GetString("pgOptions_Title");
                    pgOptions.Description = RM.GetString("pgOptions_Description");

                    pnlBase pnloptions = wizardControls[2];
                    pnlPgOptions.Controls.Add(pnloptions);
                    pnloptions.Dock = DockStyle.Fill; //Dock the control                   
                    break;
                case 3: //Creation and simulation 
                    pgCreationAndSimulation.Title = RM.GetString("pgCreationAndSim_Title");
                    pgCreationAndSimulation.Description = RM.GetString("pnlCAndS_Desc");

                    pnlBase pnlcandssimulation = wizardControls[3];
                    pnlPgCreationAndSimulation.Controls.Add(pnlcandssimulation);
                    pnlcandssimulation.Dock = DockStyle.Fill; //Dock the control
                    // Unlike the gains grid, this page and Reports call Initialise on every
                    // arrival.
                    pnlcandssimulation.Initialise();
                    break;
                case 4: //Reports
                    pgReports.Title = RM.GetString("pgReports_Title");
                    pgReports.Description = RM.GetString("pgReports_Desc");
                    pnlBase pnlreports = wizardControls[4];
                    pnlPgReports.Controls.Add(pnlreports);
                    pnlreports.Dock = DockStyle.Fill; //Dock the control
                    pnlreports.Initialise();
                    break;
                case 5: //Finish
                    // Next is enabled here only when reports are requested. Otherwise the finish
                    // page keeps the buttons already set.
                    if(DataStorage.optionsArgs.produceReports)
                    wzdTM59.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Back | EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Next | EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Cancel; //We must have reports so we can switch on the next button
                    pgFinish.Description = RM.GetString("pgFinish_Desc");
                    pgFinish.Title = RM.GetString("frmHost_Text");
                    break;
            }
        }

        private void pnl_ButtonChangeRequestEvent(object sender, ButtonChangeRequestEventArgs e)
        {
            if (!e.IsLockUnlock)
            {
                //"normal" on and off
                var x = e.Buttons;
                // Invoke runs the assignment on the form's thread and waits for it, so panels may
                // raise this from a worker thread. The value is copied to a local before the
                // lambda.
                this.Invoke(new MethodInvoker(() => { wzdTM59.WizardButtons = x; }));
            }
            else
            {
                //Lock/unlock mode
                switch (e.ButtonState)
                {
                    case wzdBtnState.btn_lock:
                        wzdTM59.LockControls();
                        break;
                    case wzdBtnState.btn_unlock:
                        wzdTM59.UnlockControls();
                        break;
                    case wzdBtnState.btn_lock_back:
                        wzdTM59.LockBackBtn();
                        break;
                    default:
                        // Any state other than the three handled ones throws.
                        throw new NotImplementedException();
                }
            }
        }

        private void wzdTM59_Finish(object sender, EDSL.Controls.Wizard.WizardForm.EventNextArgs e)
        {
            Close();
        }

        private void wzdTM59_Back(object sender, EDSL.Controls.Wizard.WizardForm.EventNextArgs e)
        {
            // CurrentPage is the page being left.
            if (e.CurrentPage == pgFinish)
                this.wzdTM59.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Back;
            if (e.CurrentPage == pgCreationAndSimulation)
                this.wzdTM59.WizardButtons = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Back | EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Next | EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Cancel;
        }

        /// <summary>
        /// Static state outlives the form. Nulling the document and emptying the list keeps a later
        /// run in the same process from reusing closed objects.
        /// </summary>
        private void frmHost_FormClosing(object sender, FormClosingEventArgs e)
        {
            if(DataStorage.galdaviaData!=null)
            {
                DataStorage.galdaviaData.Close();
                DataStorage.galdaviaData = null;
            }
            foreach(var s in DataStorage.simulateList)
            {
                s.Close();
            }
            DataStorage.simulateList.Clear();
        }
    }
}
