/*
 * Hosts a six-page wizard and ties each page to a page control held in a dictionary keyed by the
 * wizard's page index. On Next it validates the current control, calls its leave hook and then the
 * next control's enter hook. On Back it calls the current control's leave hook and then the
 * previous control's enter hook. Page controls raise button change requests that either replace
 * the stored button set, which is reapplied whenever a page is shown, or lock and unlock the
 * wizard's controls. Moving past the last page closes the form and closes the job objects and T3D
 * documents kept in the shared storage object. Closing the form runs every control's leave hook
 * and terminates the shutdown watcher.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Linq;
using System.Threading;
using Microsoft.Win32;


using DaylightAnalysis;

using SolvaVan;
using DaylightAnalysisWizard.WizardControls;
using DaylightAnalysisWizard.WzdEventArgs;

namespace DaylightAnalysisWizard
{
    public class WizardMain : Form
    {

        /// <summary>
        /// Keys 0 to 5 match the PageIndex values that InitializeComponent gives the pages. Index
        /// 0, the welcome page, gets a bare ctrlBase so that a lookup by PageIndex finds an entry
        /// on every page.
        /// </summary>
        private Dictionary<int, ctrlBase> wizardControls;
        /// <summary>
        /// Shared with the page controls through WizardIO.get(). It holds the opened T3D documents,
        /// the job objects and the weather year, and its ApplicationClosing handler also runs when
        /// the form closes.
        /// </summary>
        private WizardIO storage = WizardIO.get();
        private UserSettings settings = UserSettings.get();
        /// <summary>
        /// Starts with Cancel, Back and Next; a page control raises a button change request to
        /// lock them or to offer Finish.
        /// </summary>
        private EDSL.Controls.Wizard.WizardForm.TWizardsButtons buttonsField =
            EDSL.Controls.Wizard.WizardForm.TWizardsButtons.wbButtonCancel |
            EDSL.Controls.Wizard.WizardForm.TWizardsButtons.wbButtonBack | EDSL.Controls.Wizard.WizardForm.TWizardsButtons.Next;

        /// <summary>
        /// Terminated in WizardClosing once every page control has run its leave hook.
        /// </summary>
        private UnexpectedShutdownManager CleanShutdownWatcher = UnexpectedShutdownManager.get();
        RegistryEDSL registry = new RegistryEDSL("DaylightWizard");

        /// <summary>
        /// InitializeComponent must run before the dictionary is filled, because entries 1 to 5 are
        /// the designer-created controls and would otherwise be null.
        /// </summary>
        public WizardMain()
        {
            InitializeComponent();

            wizardControls = new Dictionary<int, ctrlBase>();
            wizardControls.Add(0, new ctrlBase());
            wizardControls.Add(1, ctrlSelectT3Ds1);
            wizardControls.Add(2, ctrlTags1);
            wizardControls.Add(3, ctrlDefaultSettings1);
            wizardControls.Add(4, ctrlCalculationSettings1);
            wizardControls.Add(5, ctrlSaveSimulate);

            wizardForm.Next += WizardNextPressed;
            wizardForm.Back += WizardBackPressed;

            // Handlers run in subscription order, so the page controls' leave hooks run before the
            // storage object's closing handler.
            this.FormClosing += WizardClosing;
            this.FormClosing += storage.ApplicationClosing; 

            wizardForm.PageShown += pageShownEventHandler;
            wizardForm.Finish += finishPressedHandler;

            // This also subscribes the bare ctrlBase at index 0, so a request from any entry
            // reaches the same handler.
            foreach (var x in wizardControls.Values)
            {
                // Set up handlers for Passing & reciving button changes
                x.ButtonChangeRequestEvent += ButtonChangeRequestEventHandler;
            }
        }

        /// <summary>
        /// Each leave hook is wrapped on its own, so one failing page does not stop the remaining
        /// pages or the watcher termination.
        /// </summary>
        private void WizardClosing(object sender, EventArgs e) // Perform Cleanup
        {
            foreach (var x in wizardControls.Values)
            {
                try
                {
                    x.LeavingPanel();
                }
                catch (Exception exc) { exc.ToString(); }
            }

            CleanShutdownWatcher.Terminate();
        }

        private void finishPressedHandler(object sender, EventArgs e)
        {
            MessageBox.Show("Finish pressed.");
        }

        /// <summary>
        /// Reapplying the stored set on every page change carries a requested button set over to
        /// the pages that follow.
        /// </summary>
        private void pageShownEventHandler(object sender, EventArgs e)
        {
            wizardForm.WizardButtons = buttonsField;
        }

        /// <summary>
        /// Example with six pages: on page 4 the handler leaves 4 and enters 5. On page 5, 5 + 1 is
        /// not below 6, so nothing is entered, and 5 + 1 == 6 takes the closing branch.
        /// </summary>
        private void WizardNextPressed(object sender, EventArgs e)
        {   
            // A page that fails validation is stepped back one page and the leave and enter
            // calls below are skipped.
            if (!wizardControls[wizardForm.PageIndex].isValid())
            {
                wizardForm.StepBack(1);
                return;
            }

            wizardControls[wizardForm.PageIndex].LeavingPanel();
            if (wizardForm.PageIndex + 1 < wizardForm.Pages.Count)
            {
                wizardControls[wizardForm.PageIndex + 1].EnterForward();
            }

            // Finish pressed 
            if (wizardForm.PageIndex + 1 == wizardForm.Pages.Count)
            {
                // Close raises FormClosing, so WizardClosing runs every leave hook again,
                // including the one just called, before the jobs and documents below are closed.
                this.Close();


                // Either storage member may be null if the wizard never loaded it, so each one is
                // checked before it is closed.
                if (storage.JobObjects != null)
                {
                    foreach (var job in storage.JobObjects)
                    {
                        job.close();
                    }
                }

                if (storage.ExistingT3D != null) { storage.ExistingT3D.close(false); }
                if (storage.ProposedT3D != null) { storage.ProposedT3D.close(false); }
            }
        }

        /// <summary>
        /// The current control always gets its leave hook, even when no previous control is
        /// entered.
        /// </summary>
        private void WizardBackPressed(object sender, EventArgs e)
        {
            wizardControls[wizardForm.PageIndex].LeavingPanel();
            // The check is strictly greater than zero, so going back from page 1 to the welcome
            // page calls no EnterBackward. For example, on page 1, 1 - 1 = 0 fails the test.
            if (wizardForm.PageIndex - 1 > 0)
            {
                wizardControls[wizardForm.PageIndex - 1].EnterBackward();
            }

            // On the last page (index 5 of 6) the stored set becomes Back, Finish and Cancel, and
            // it is applied at the next PageShown.
            if (wizardForm.PageIndex == wizardForm.Pages.Count - 1) // Back from last page
            {
                buttonsField = EDSL.Controls.Wizard.WizardForm.TWizardsButtons.wbButtonBack |
                    EDSL.Controls.Wizard.WizardForm.TWizardsButtons.wbButtonFinish |
                    EDSL.Controls.Wizard.WizardForm.TWizardsButtons.wbButtonCancel;
            }
        }

        /// <summary>
        /// Page controls pick one of two modes: they either send a whole new button set or send a
        /// lock state.
        /// </summary>
        public void ButtonChangeRequestEventHandler(object sender, ButtonChangeRequestEventArgs e)
        {
            if (e.IsLockUnlock == false) // Change text
            {
                // Buts change now if form isn't loaded, ie a call in the form load function
                buttonsField = e.Buttons;
                // The set is stored first so the next PageShown reapplies it. Invoke runs the
                // assignment on the form's UI thread, which lets a page raise the request from
                // another thread.
                this.Invoke(new MethodInvoker(delegate () { wizardForm.WizardButtons = buttonsField; }));
            }
            else // Lock unlock
            {
                // Unlike the set change, these calls run on whatever thread raised the event.
                switch (e.ButtonState)
                {
                    case wzdBtnState.btn_lock:
                        wizardForm.LockControls();
                        break;
                    case wzdBtnState.btn_unlock:
                        wizardForm.UnlockControls();
                        break;
                    case wzdBtnState.btn_lock_back:
                        wizardForm.LockBackBtn();
                        break;
                    // Any state other than the three handled ones throws back into the page
                    // control that raised the request.
                    default: throw new NotImplementedException();
                }
            }
        }
        
        private void wizardForm_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Finds a folder, opens existing.t3d and proposed.t3d from it into storage, then loads a
        /// weather year. It reports each outcome in a tray balloon and stops at the first failure.
        /// </summary>
        private void autoload()
        {
            #region get path to existing .t3d files
            // The project folder starts as the Path value of the TasManager current-project key
            // and stays empty if the key or value is absent.
            RegistryKey key = Registry.CurrentUser.OpenSubKey(@"Software\EDSL\TasManager\CurrentProject");
            Object projecttest = key != null ? key.GetValue("Path") : null;
            if (key != null) { key.Close(); }
            string path = "";
            if (projecttest != null) { path = projecttest.ToString(); }

            RegistryKey key3 = Registry.CurrentUser.OpenSubKey(@"Software\EDSL\TasManager");
            // When the TasManager key is missing or its Arch value is 0 (0 also when the value is
            // absent), the last T3D folder from user settings replaces the path, but only if that
            // folder exists. The value is unboxed as int, so it must be stored as a DWORD.
            if (key3 == null || (int)key3.GetValue("Arch", 0) == 0)
            {
                string LastT3D = settings.LastT3DDirectory;
                if (LastT3D != null && Directory.Exists(LastT3D)) { path = LastT3D; }
            }
            if (key3 != null) { key3.Close(); }

            string existingPath = Path.Combine(path, "existing.t3d");
            string proposedPath = Path.Combine(path, "proposed.t3d");
            #endregion
            // Both files must exist; if either is missing, neither is opened and the weather step
            // is skipped.
            if (File.Exists(existingPath) && File.Exists(proposedPath))
            {
                storage.openT3D(existingPath, T3DType.Existing);
                storage.openT3D(proposedPath, T3DType.Proposed);
            }
            else
            {
                new NotifyIcon { Icon = SystemIcons.Exclamation, Visible = true }.ShowBalloonTip(5000, "Autoload Fail", "Could not load existing & proposed docs", ToolTipIcon.Error);
                return;
            }

            // Any exception here, including a failed open, is caught and shown as the weather
            // failure balloon.
            try
            {
                GALDAVIA.Document weatherdoc = new GALDAVIA.Document();
                if (!weatherdoc.openReadOnly(@"\\fileserver.example\projects\Sample User\cibseweather2005.galdavia")) { throw new Exception("Couldn't open weather."); }
                // Takes the first weather year from the first child folder of the weather root and
                // wraps it for storage.
                WeatherYear wy = new WeatherYear(weatherdoc.weatherRoot.childFolders(1).weatherYears(1));
                storage.WeatherYear = wy;
                weatherdoc.close();
            }
            catch
            {
                new NotifyIcon { Icon = SystemIcons.Exclamation, Visible = true }.ShowBalloonTip(5000, "Autoload Fail", "Could not load weather.", ToolTipIcon.Error);
                return;
            }

            new NotifyIcon { Icon = SystemIcons.Information, Visible = true }.ShowBalloonTip(5000, "Autoload", "Autoload Successful", ToolTipIcon.Info);
        }
        /// <summary>
        /// Disposes the designer container, which owns the tooltip, before the base form disposes.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        #region Member Declarations
        private System.ComponentModel.IContainer components;
        private EDSL.Controls.Wizard.WizardWelcomePage wizardWelcomePage1;
        private EDSL.Controls.Wizard.WizardPageBase wzdpgSelectT3Ds;
        private EDSL.Controls.Wizard.WizardPageBase wzdpgZoneSettings;
        private EDSL.Controls.Tree.TreeColumn tcName;
        private EDSL.Controls.Tree.TreeColumn tcFloorRef;
        private EDSL.Controls.Tree.TreeColumn tcBuildRef;
        private EDSL.Controls.Tree.TreeColumn tcRoomUse;
        private EDSL.Controls.Tree.TreeColumn tcDFWorkPlaneH;
        private EDSL.Controls.Tree.TreeColumn tcDFGridSize;
        private ToolTip toolTipRestoreDefault;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeName;
        private EDSL.Controls.Tree.TreeColumn tcDDWorkPlaneH;
        private EDSL.Controls.Tree.TreeColumn tcDDGridSize;
        private EDSL.Controls.Tree.TreeColumn tcFloorArea;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeFloorArea;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeFloorRef;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeBuildingName;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeRoomUse;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeDFWPH;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeDFGS;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeDDWPH;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeDDGS;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeEFZWPH;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeEFZGS;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeVSCONOFF;
        private EDSL.Controls.Tree.TreeColumn tcEFZWPH;
        private EDSL.Controls.Tree.TreeColumn tcEFZGridSize;
        private EDSL.Controls.Tree.TreeColumn tvboolVSC;
        private EDSL.Controls.Wizard.WizardPageBase wdzpgDefaults;
        private EDSL.Controls.Tree.TreeColumn tcDFAM;
        private EDSL.Controls.Tree.TreeColumn tcDDAM;
        private EDSL.Controls.Tree.TreeColumn tcEFZAM;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeDFAM;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeDDAM;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeEFZAM;
        private EDSL.Controls.Wizard.WizardPageBase wdzpgSaveSimulate;
        /// <summary>
        /// The order of its Pages list fixes the PageIndex values used as dictionary keys, so
        /// reordering pages means reordering the dictionary too.
        /// </summary>
        private EDSL.Controls.Wizard.WizardForm wizardForm;
        private EDSL.Controls.Tree.TreeColumn tcboolPO;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodePOONOFF;
        private EDSL.Controls.Tree.NodeControls.NodeIcon nodeIconOverride;
        public Panel pnlSaveSimulate;
        /// <summary>
        /// This control is nested in pnlSaveSimulate instead of being placed directly on its page
        /// like the other four page controls.
        /// </summary>
        private ctrlSaveSimulate ctrlSaveSimulate;
        private EDSL.Controls.Tree.TreeColumn tcboolAPSH;
        private EDSL.Controls.Tree.NodeControls.NodeTextBox nodeAPSHONOFF;
        private ctrlSelectT3Ds ctrlSelectT3Ds1;
        private ctrlCalculationSettings ctrlCalculationSettings1;
        private ctrlDefaultSettings ctrlDefaultSettings1;
        private EDSL.Controls.Wizard.WizardPageBase wzdpgTagEdit;
        private ctrlTags ctrlTags1;
        #endregion

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WizardMain));
            this.toolTipRestoreDefault = new System.Windows.Forms.ToolTip(this.components);
            this.wizardForm = new EDSL.Controls.Wizard.WizardForm();
            this.wizardWelcomePage1 = new EDSL.Controls.Wizard.WizardWelcomePage();
            this.wzdpgSelectT3Ds = new EDSL.Controls.Wizard.WizardPageBase();
            this.wzdpgTagEdit = new EDSL.Controls.Wizard.WizardPageBase();
            this.wdzpgDefaults = new EDSL.Controls.Wizard.WizardPageBase();
            this.wzdpgZoneSettings = new EDSL.Controls.Wizard.WizardPageBase();
            this.wdzpgSaveSimulate = new EDSL.Controls.Wizard.WizardPageBase();
            this.pnlSaveSimulate = new System.Windows.Forms.Panel();
            this.tcName = new EDSL.Controls.Tree.TreeColumn();
            this.tcFloorArea = new EDSL.Controls.Tree.TreeColumn();
            this.tcFloorRef = new EDSL.Controls.Tree.TreeColumn();
            this.tcBuildRef = new EDSL.Controls.Tree.TreeColumn();
            this.tcRoomUse = new EDSL.Controls.Tree.TreeColumn();
            this.tcDFWorkPlaneH = new EDSL.Controls.Tree.TreeColumn();
            this.tcDFGridSize = new EDSL.Controls.Tree.TreeColumn();
            this.tcDFAM = new EDSL.Controls.Tree.TreeColumn();
            this.tcDDWorkPlaneH = new EDSL.Controls.Tree.TreeColumn();
            this.tcDDGridSize = new EDSL.Controls.Tree.TreeColumn();
            this.tcDDAM = new EDSL.Controls.Tree.TreeColumn();
            this.tcEFZWPH = new EDSL.Controls.Tree.TreeColumn();
            this.tcEFZGridSize = new EDSL.Controls.Tree.TreeColumn();
            this.tcEFZAM = new EDSL.Controls.Tree.TreeColumn();
            this.tvboolVSC = new EDSL.Controls.Tree.TreeColumn();
            this.tcboolPO = new EDSL.Controls.Tree.TreeColumn();
            this.tcboolAPSH = new EDSL.Controls.Tree.TreeColumn();
            this.nodeIconOverride = new EDSL.Controls.Tree.NodeControls.NodeIcon();
            this.nodeName = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeFloorArea = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeFloorRef = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeBuildingName = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeRoomUse = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeDFWPH = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeDFGS = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeDFAM = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeDDWPH = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeDDGS = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeDDAM = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeEFZWPH = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeEFZGS = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeEFZAM = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeVSCONOFF = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodePOONOFF = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.nodeAPSHONOFF = new EDSL.Controls.Tree.NodeControls.NodeTextBox();
            this.ctrlSelectT3Ds1 = new DaylightAnalysisWizard.WizardControls.ctrlSelectT3Ds();
            this.ctrlTags1 = new DaylightAnalysisWizard.WizardControls.ctrlTags();
            this.ctrlDefaultSettings1 = new DaylightAnalysisWizard.WizardControls.ctrlDefaultSettings();
            this.ctrlCalculationSettings1 = new DaylightAnalysisWizard.WizardControls.ctrlCalculationSettings();
            this.ctrlSaveSimulate = new DaylightAnalysisWizard.WizardControls.ctrlSaveSimulate();
            this.wzdpgSelectT3Ds.SuspendLayout();
            this.wzdpgTagEdit.SuspendLayout();
            this.wdzpgDefaults.SuspendLayout();
            this.wzdpgZoneSettings.SuspendLayout();
            this.wdzpgSaveSimulate.SuspendLayout();
            this.pnlSaveSimulate.SuspendLayout();
            this.SuspendLayout();
            // 
            // wizardForm
            // 
            this.wizardForm.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.wizardForm.Location = new System.Drawing.Point(3, 3);
            this.wizardForm.Name = "wizardForm";
            this.wizardForm.PageIndex = 0;
            this.wizardForm.Pages.AddRange(new EDSL.Controls.Wizard.WizardPageBase[] {
            this.wizardWelcomePage1,
            this.wzdpgSelectT3Ds,
            this.wzdpgTagEdit,
            this.wdzpgDefaults,
            this.wzdpgZoneSettings,
            this.wdzpgSaveSimulate});
            this.wizardForm.Size = new System.Drawing.Size(844, 562);
            this.wizardForm.TabIndex = 0;
            // 
            // wizardWelcomePage1
            // 
            this.wizardWelcomePage1.BackColor = System.Drawing.Color.White;
            this.wizardWelcomePage1.Description = "This tool will guide you through the process of performing Daylight Analysis calculations such as...";
            this.wizardWelcomePage1.Description2 = "Right-of-Light (Equivalent First Zone), Vertical Sky Component, Daylight Factors," +
    " Daylight Distribution, permanent Overshadowing, Annual Probable Sunlight Hours" +
    " and more.";
            this.wizardWelcomePage1.HeaderImage = global::DaylightAnalysisWizard.Properties.Resources.Render___Copy__2_;
            this.wizardWelcomePage1.Index = 0;
            this.wizardWelcomePage1.Name = "wizardWelcomePage1";
            this.wizardWelcomePage1.Size = new System.Drawing.Size(844, 515);
            this.wizardWelcomePage1.TabIndex = 0;
            this.wizardWelcomePage1.Title = "Welcome to the Daylight Analysis Wizard";
            this.wizardWelcomePage1.WizardPageParent = this.wizardForm;
            // 
            // wzdpgSelectT3Ds
            // 
            this.wzdpgSelectT3Ds.Controls.Add(this.ctrlSelectT3Ds1);
            this.wzdpgSelectT3Ds.Description = "Select the T3D files to be used for the analysis";
            this.wzdpgSelectT3Ds.Dock = System.Windows.Forms.DockStyle.Fill;
            this.wzdpgSelectT3Ds.Index = 1;
            this.wzdpgSelectT3Ds.Location = new System.Drawing.Point(0, 0);
            this.wzdpgSelectT3Ds.Name = "wzdpgSelectT3Ds";
            this.wzdpgSelectT3Ds.Size = new System.Drawing.Size(828, 451);
            this.wzdpgSelectT3Ds.TabIndex = 0;
            this.wzdpgSelectT3Ds.Title = "Select Files";
            this.wzdpgSelectT3Ds.WizardPageParent = this.wizardForm;
            // 
            // wzdpgTagEdit
            // 
            this.wzdpgTagEdit.Controls.Add(this.ctrlTags1);
            this.wzdpgTagEdit.Description = "Apply tags to zones, such as \'Room Use\' and \'Building Reference\'";
            this.wzdpgTagEdit.Dock = System.Windows.Forms.DockStyle.Fill;
            this.wzdpgTagEdit.Index = 2;
            this.wzdpgTagEdit.Location = new System.Drawing.Point(0, 0);
            this.wzdpgTagEdit.Name = "wzdpgTagEdit";
            this.wzdpgTagEdit.Size = new System.Drawing.Size(828, 451);
            this.wzdpgTagEdit.TabIndex = 0;
            this.wzdpgTagEdit.Title = "Apply Tags";
            this.wzdpgTagEdit.WizardPageParent = this.wizardForm;
            // 
            // wdzpgDefaults
            // 
            this.wdzpgDefaults.Controls.Add(this.ctrlDefaultSettings1);
            this.wdzpgDefaults.Description = "Review the default calculation settings for each type of calculation";
            this.wdzpgDefaults.Dock = System.Windows.Forms.DockStyle.Fill;
            this.wdzpgDefaults.Index = 3;
            this.wdzpgDefaults.Location = new System.Drawing.Point(0, 0);
            this.wdzpgDefaults.Name = "wdzpgDefaults";
            this.wdzpgDefaults.Size = new System.Drawing.Size(828, 451);
            this.wdzpgDefaults.TabIndex = 0;
            this.wdzpgDefaults.Title = "Default Calculation Settings";
            this.wdzpgDefaults.WizardPageParent = this.wizardForm;
            // 
            // wzdpgZoneSettings
            // 
            this.wzdpgZoneSettings.Controls.Add(this.ctrlCalculationSettings1);
            this.wzdpgZoneSettings.Description = "Review the calculation settings for each zone...";
            this.wzdpgZoneSettings.Dock = System.Windows.Forms.DockStyle.Fill;
            this.wzdpgZoneSettings.Index = 4;
            this.wzdpgZoneSettings.Location = new System.Drawing.Point(0, 0);
            this.wzdpgZoneSettings.Name = "wzdpgZoneSettings";
            this.wzdpgZoneSettings.Size = new System.Drawing.Size(828, 451);
            this.wzdpgZoneSettings.TabIndex = 0;
            this.wzdpgZoneSettings.Title = "Calculation Settings";
            this.wzdpgZoneSettings.WizardPageParent = this.wizardForm;
            // 
            // wdzpgSaveSimulate
            // 
            this.wdzpgSaveSimulate.Controls.Add(this.pnlSaveSimulate);
            this.wdzpgSaveSimulate.Description = "Choose where to save the results and simulate...";
            this.wdzpgSaveSimulate.Dock = System.Windows.Forms.DockStyle.Fill;
            this.wdzpgSaveSimulate.Index = 5;
            this.wdzpgSaveSimulate.Location = new System.Drawing.Point(0, 0);
            this.wdzpgSaveSimulate.Name = "wdzpgSaveSimulate";
            this.wdzpgSaveSimulate.Size = new System.Drawing.Size(828, 451);
            this.wdzpgSaveSimulate.TabIndex = 0;
            this.wdzpgSaveSimulate.Title = "Save and Simulate";
            this.wdzpgSaveSimulate.WizardPageParent = this.wizardForm;
            // 
            // pnlSaveSimulate
            // 
            this.pnlSaveSimulate.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.pnlSaveSimulate.Controls.Add(this.ctrlSaveSimulate);
            this.pnlSaveSimulate.Location = new System.Drawing.Point(57, 10);
            this.pnlSaveSimulate.Name = "pnlSaveSimulate";
            this.pnlSaveSimulate.Size = new System.Drawing.Size(708, 426);
            this.pnlSaveSimulate.TabIndex = 0;
            // 
            // tcName
            // 
            this.tcName.Header = "Zone Name";
            this.tcName.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcName.TooltipText = "Zone Name";
            this.tcName.Width = 120;
            // 
            // tcFloorArea
            // 
            this.tcFloorArea.Header = "Floor Area";
            this.tcFloorArea.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcFloorArea.TooltipText = "Floor Area (m2)";
            this.tcFloorArea.Width = 60;
            // 
            // tcFloorRef
            // 
            this.tcFloorRef.Header = "Floor Ref";
            this.tcFloorRef.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcFloorRef.TooltipText = "Floor Reference";
            this.tcFloorRef.Width = 80;
            // 
            // tcBuildRef
            // 
            this.tcBuildRef.Header = "Building";
            this.tcBuildRef.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcBuildRef.TooltipText = "Building Reference";
            this.tcBuildRef.Width = 80;
            // 
            // tcRoomUse
            // 
            this.tcRoomUse.Header = "Room Use";
            this.tcRoomUse.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcRoomUse.TooltipText = "Room Use";
            this.tcRoomUse.Width = 80;
            // 
            // tcDFWorkPlaneH
            // 
            this.tcDFWorkPlaneH.Header = "DF WPH";
            this.tcDFWorkPlaneH.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcDFWorkPlaneH.TooltipText = "Daylight Factor Working Plane Height (m)";
            // 
            // tcDFGridSize
            // 
            this.tcDFGridSize.Header = "DF GS";
            this.tcDFGridSize.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcDFGridSize.TooltipText = "Daylight Factor Grid Size (m)";
            // 
            // tcDFAM
            // 
            this.tcDFAM.Header = "DF AM";
            this.tcDFAM.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcDFAM.TooltipText = "Daylight Factor Area Margin (m)";
            // 
            // tcDDWorkPlaneH
            // 
            this.tcDDWorkPlaneH.Header = "DD WPH";
            this.tcDDWorkPlaneH.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcDDWorkPlaneH.TooltipText = "Daylight Distribution Working Plane Height (m)";
            // 
            // tcDDGridSize
            // 
            this.tcDDGridSize.Header = "DD GS";
            this.tcDDGridSize.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcDDGridSize.TooltipText = "Daylight Distribution Grid Size (m)";
            // 
            // tcDDAM
            // 
            this.tcDDAM.Header = "DD AM";
            this.tcDDAM.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcDDAM.TooltipText = "Daylight Distribution Area Margin from Walls (m)";
            // 
            // tcEFZWPH
            // 
            this.tcEFZWPH.Header = "EFZ WPH";
            this.tcEFZWPH.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcEFZWPH.TooltipText = "Equivalent First Zone Working Plane Height (m)";
            this.tcEFZWPH.Width = 55;
            // 
            // tcEFZGridSize
            // 
            this.tcEFZGridSize.Header = "EFZ GS";
            this.tcEFZGridSize.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcEFZGridSize.TooltipText = "Equivalent First Zone Grid Size (m)";
            // 
            // tcEFZAM
            // 
            this.tcEFZAM.Header = "EFZ AM";
            this.tcEFZAM.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcEFZAM.TooltipText = "Equivalent First Zone Area Margin from Walls (m)";
            // 
            // tvboolVSC
            // 
            this.tvboolVSC.Header = "VSC";
            this.tvboolVSC.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tvboolVSC.TooltipText = "Perform Vertical Sky Component calculations?";
            this.tvboolVSC.Width = 40;
            // 
            // tcboolPO
            // 
            this.tcboolPO.Header = "PO";
            this.tcboolPO.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcboolPO.TooltipText = "Perform permanent Overshadowing Calculation?";
            this.tcboolPO.Width = 40;
            // 
            // tcboolAPSH
            // 
            this.tcboolAPSH.Header = "APSH";
            this.tcboolAPSH.SortOrder = System.Windows.Forms.SortOrder.None;
            this.tcboolAPSH.TooltipText = null;
            // 
            // nodeIconOverride
            // 
            this.nodeIconOverride.DataPropertyName = "OverrideIcon";
            this.nodeIconOverride.LeftMargin = 1;
            this.nodeIconOverride.ParentColumn = this.tcName;
            // 
            // nodeName
            // 
            this.nodeName.DataPropertyName = "Name";
            this.nodeName.EditEnabled = false;
            this.nodeName.IncrementalSearchEnabled = true;
            this.nodeName.LeftMargin = 3;
            this.nodeName.ParentColumn = this.tcName;
            this.nodeName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeFloorArea
            // 
            this.nodeFloorArea.DataPropertyName = "FloorArea";
            this.nodeFloorArea.EditEnabled = false;
            this.nodeFloorArea.IncrementalSearchEnabled = true;
            this.nodeFloorArea.LeftMargin = 3;
            this.nodeFloorArea.ParentColumn = this.tcFloorArea;
            this.nodeFloorArea.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeFloorRef
            // 
            this.nodeFloorRef.DataPropertyName = "FloorRef";
            this.nodeFloorRef.EditEnabled = false;
            this.nodeFloorRef.IncrementalSearchEnabled = true;
            this.nodeFloorRef.LeftMargin = 3;
            this.nodeFloorRef.ParentColumn = this.tcFloorRef;
            this.nodeFloorRef.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeBuildingName
            // 
            this.nodeBuildingName.DataPropertyName = "BuildingRef";
            this.nodeBuildingName.EditEnabled = false;
            this.nodeBuildingName.IncrementalSearchEnabled = true;
            this.nodeBuildingName.LeftMargin = 3;
            this.nodeBuildingName.ParentColumn = this.tcBuildRef;
            this.nodeBuildingName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeRoomUse
            // 
            this.nodeRoomUse.DataPropertyName = "RoomUse";
            this.nodeRoomUse.EditEnabled = false;
            this.nodeRoomUse.IncrementalSearchEnabled = true;
            this.nodeRoomUse.LeftMargin = 3;
            this.nodeRoomUse.ParentColumn = this.tcRoomUse;
            this.nodeRoomUse.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeDFWPH
            // 
            this.nodeDFWPH.DataPropertyName = "DFWPH";
            this.nodeDFWPH.IncrementalSearchEnabled = true;
            this.nodeDFWPH.LeftMargin = 3;
            this.nodeDFWPH.ParentColumn = this.tcDFWorkPlaneH;
            // 
            // nodeDFGS
            // 
            this.nodeDFGS.DataPropertyName = "DFGS";
            this.nodeDFGS.IncrementalSearchEnabled = true;
            this.nodeDFGS.LeftMargin = 3;
            this.nodeDFGS.ParentColumn = this.tcDFGridSize;
            this.nodeDFGS.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeDFAM
            // 
            this.nodeDFAM.DataPropertyName = "DFAM";
            this.nodeDFAM.IncrementalSearchEnabled = true;
            this.nodeDFAM.LeftMargin = 3;
            this.nodeDFAM.ParentColumn = this.tcDFAM;
            this.nodeDFAM.Trimming = System.Drawing.StringTrimming.EllipsisCharacter;
            // 
            // nodeDDWPH
            // 
            this.nodeDDWPH.DataPropertyName = "DDWPH";
            this.nodeDDWPH.IncrementalSearchEnabled = true;
            this.nodeDDWPH.LeftMargin = 3;
            this.nodeDDWPH.ParentColumn = this.tcDDWorkPlaneH;
            // 
            // nodeDDGS
            // 
            this.nodeDDGS.DataPropertyName = "DDGS";
            this.nodeDDGS.IncrementalSearchEnabled = true;
            this.nodeDDGS.LeftMargin = 3;
            this.nodeDDGS.ParentColumn = this.tcDDGridSize;
            // 
            // nodeDDAM
            // 
            this.nodeDDAM.DataPropertyName = "DDAM";
            this.nodeDDAM.IncrementalSearchEnabled = true;
            this.nodeDDAM.LeftMargin = 3;
            this.nodeDDAM.ParentColumn = this.tcDDAM;
            // 
            // nodeEFZWPH
            // 
            this.nodeEFZWPH.DataPropertyName = "EFZWPH";
            this.nodeEFZWPH.IncrementalSearchEnabled = true;
            this.nodeEFZWPH.LeftMargin = 3;
            this.nodeEFZWPH.ParentColumn = this.tcEFZWPH;
            // 
            // nodeEFZGS
            // 
            this.nodeEFZGS.DataPropertyName = "EFZGS";
            this.nodeEFZGS.IncrementalSearchEnabled = true;
            this.nodeEFZGS.LeftMargin = 3;
            this.nodeEFZGS.ParentColumn = this.tcEFZGridSize;
            // 
            // nodeEFZAM
            // 
            this.nodeEFZAM.DataPropertyName = "EFZAM";
            this.nodeEFZAM.IncrementalSearchEnabled = true;
            this.nodeEFZAM.LeftMargin = 3;
            this.nodeEFZAM.ParentColumn = this.tcEFZAM;
            // 
            // nodeVSCONOFF
            // 
            this.nodeVSCONOFF.DataPropertyName = "VSCONOFF";
            this.nodeVSCONOFF.EditEnabled = false;
            this.nodeVSCONOFF.IncrementalSearchEnabled = true;
            this.nodeVSCONOFF.LeftMargin = 3;
            this.nodeVSCONOFF.ParentColumn = this.tvboolVSC;
            // 
            // nodePOONOFF
            // 
            this.nodePOONOFF.DataPropertyName = "POONOFF";
            this.nodePOONOFF.EditEnabled = false;
            this.nodePOONOFF.IncrementalSearchEnabled = true;
            this.nodePOONOFF.LeftMargin = 3;
            this.nodePOONOFF.ParentColumn = this.tcboolPO;
            // 
            // nodeAPSHONOFF
            // 
            this.nodeAPSHONOFF.DataPropertyName = "APSHONOFF";
            this.nodeAPSHONOFF.IncrementalSearchEnabled = true;
            this.nodeAPSHONOFF.LeftMargin = 3;
            this.nodeAPSHONOFF.ParentColumn = this.tcboolAPSH;
            // 
            // ctrlSelectT3Ds1
            // 
            this.ctrlSelectT3Ds1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctrlSelectT3Ds1.Location = new System.Drawing.Point(24, -4);
            this.ctrlSelectT3Ds1.Name = "ctrlSelectT3Ds1";
            this.ctrlSelectT3Ds1.Size = new System.Drawing.Size(768, 439);
            this.ctrlSelectT3Ds1.TabIndex = 0;
            // 
            // ctrlTags1
            // 
            this.ctrlTags1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctrlTags1.Location = new System.Drawing.Point(3, 3);
            this.ctrlTags1.Name = "ctrlTags1";
            this.ctrlTags1.Size = new System.Drawing.Size(821, 451);
            this.ctrlTags1.TabIndex = 0;
            // 
            // ctrlDefaultSettings1
            // 
            this.ctrlDefaultSettings1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctrlDefaultSettings1.Location = new System.Drawing.Point(45, -3);
            this.ctrlDefaultSettings1.Name = "ctrlDefaultSettings1";
            this.ctrlDefaultSettings1.Size = new System.Drawing.Size(730, 451);
            this.ctrlDefaultSettings1.TabIndex = 0;
            // 
            // ctrlCalculationSettings1
            // 
            this.ctrlCalculationSettings1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctrlCalculationSettings1.Location = new System.Drawing.Point(14, 6);
            this.ctrlCalculationSettings1.Name = "ctrlCalculationSettings1";
            this.ctrlCalculationSettings1.Size = new System.Drawing.Size(799, 442);
            this.ctrlCalculationSettings1.TabIndex = 0;
            // 
            // ctrlSaveSimulate
            // 
            this.ctrlSaveSimulate.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.ctrlSaveSimulate.BackColor = System.Drawing.SystemColors.Control;
            this.ctrlSaveSimulate.Location = new System.Drawing.Point(0, 0);
            this.ctrlSaveSimulate.Name = "ctrlSaveSimulate";
            this.ctrlSaveSimulate.Size = new System.Drawing.Size(703, 419);
            this.ctrlSaveSimulate.TabIndex = 0;
            // 
            // WizardMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(847, 568);
            this.Controls.Add(this.wizardForm);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "WizardMain";
            this.Text = "Daylight Analysis Wizard";
            this.wzdpgSelectT3Ds.ResumeLayout(false);
            this.wzdpgTagEdit.ResumeLayout(false);
            this.wdzpgDefaults.ResumeLayout(false);
            this.wzdpgZoneSettings.ResumeLayout(false);
            this.wdzpgSaveSimulate.ResumeLayout(false);
            this.pnlSaveSimulate.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
