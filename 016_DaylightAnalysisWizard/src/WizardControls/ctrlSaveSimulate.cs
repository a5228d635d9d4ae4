/*
 * Builds and runs the final page of the wizard, where the user picks output file paths and then
 * starts the daylight calculations. On entry it refreshes the output-file list on the UI thread
 * and builds the job tree on a background thread, turning the zones chosen in earlier steps into
 * paired Existing and Proposed jobs stored in the shared WizardIO. Clicking Simulate starts as
 * many jobs as the thread limit allows, and each job-finished event starts one more job whose
 * dependencies are done. When every job has finished, a BackgroundWorker merges the results,
 * writes the CSV files and then starts the results-file job. Output paths live both in the local
 * path fields and in data.OutputPaths, and every path-changing handler keeps the two in step with
 * the list items.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Threading;
using System.Windows.Forms;
using DaylightAnalysis;
using DaylightAnalysisWizard.job_objects;
using DaylightAnalysisWizard.LogViewing;
using DaylightAnalysisWizard.WzdEventArgs;
using EDSL.Controls.Wizard;
using DaylightAnalysis.Logging;
using DaylightAnalysisResults.data;
using EDSL.Controls.Tree;
using System.IO;

namespace DaylightAnalysisWizard.WizardControls
{
    public partial class ctrlSaveSimulate : ctrlBase
    {
        /// <summary>
        /// Local copies of the output paths; each starts as "Not set." until guessFilePaths fills
        /// it, and every later change writes the same value into data.OutputPaths.
        /// </summary>
        string pathDD = "Not set.";
        string pathDF = "Not set.";
        string pathEFZ = "Not set.";
        string pathPO = "Not set.";
        string pathVSC = "Not set.";
        string pathAPSH = "Not set.";
        string pathResultsFile = "Not set.";

        /// <summary>
        /// Shared wizard state and user settings, both taken from get() accessors; the zone
        /// choices, loaded documents, job list and output paths are all read from and written to
        /// these objects.
        /// </summary>
        private WizardIO data = WizardIO.get();
        private UserSettings settings = UserSettings.get();

        /// <summary>
        /// Set in onPage; jobFinishedEventHandler passes it to Invoke so a waiting job is started
        /// on the control's thread, not on the thread that raised the finish event.
        /// </summary>
        private startNewCalcDelegate startNewCalcHandler;
        /// <summary>
        /// Milliseconds (ticks divided by 10000) of the last tree repaint, used by
        /// propertyChangedEventHandler to limit repaints to about one every 500 ms.
        /// </summary>
        private long timeLastField = (System.DateTime.Now.Ticks/10000);
        /// <summary>
        /// Starts five seconds in the future, so postProgress skips updates for about 5.5 seconds
        /// after construction unless the value is 100.
        /// </summary>
        private DateTime lastMessage = System.DateTime.Now.AddSeconds(5);
        private TreeModel tvModelField;
        /// <summary>
        /// Thread running generateTreeViewData; kept so it can be aborted when the handle is
        /// destroyed or Ctrl+Alt+A is pressed.
        /// </summary>
        private Thread backgroundThread;
        /// <summary>
        /// Set when the handle is destroyed so generateTreeViewData does not raise its final button
        /// request.
        /// </summary>
        private bool requestCancelledField = false;

        /// <summary>
        /// Job that saves the results file; it is not added to data.JobObjects, depends on every
        /// job in it, and is started by processResults once the CSV files are written.
        /// </summary>
        private jobject resultsExtractionJob;

        /// <summary>
        /// One reusable list item per output file; ItemActivateEventHandler finds which file to
        /// change by comparing the focused item against these references, so they are created only
        /// once.
        /// </summary>
        private ListViewItem colDaylightFactor;
        private ListViewItem colDaylightDistribution;
        private ListViewItem colEquivalentFirstZone;
        private ListViewItem colVerticalSkyComponent;
        private ListViewItem colpermanentOvershadowing;
        private ListViewItem colAnnualProbableSunlightHours;
        private ListViewItem colResultsFile;
        /// <summary>
        /// Stops initSaveBox from running again and replacing the item objects that the list and
        /// handlers refer to.
        /// </summary>
        private bool isInitialised = false;

        private delegate void startNewCalcDelegate(jobject job);

        /// <summary>
        /// Ensures the results post-processing worker is started only once per run, even when
        /// several finish events see every job done.
        /// </summary>
        private bool postProcessingStarted = false;
        /// <summary>
        /// Tracks whether the progress bar is shown, so postProgress enables it on the first
        /// non-empty message and hides it on an empty one.
        /// </summary>
        private bool statusBarEnabled = false;

        /// <summary>
        /// Sets up the designer controls and then wires the list view's resize and activate events,
        /// which the designer code does not subscribe.
        /// </summary>
        public ctrlSaveSimulate()
        {
            InitializeComponent();

            lstvwSaveFiles.SizeChanged += new System.EventHandler(this.SizeChangedEventHandler);
            lstvwSaveFiles.ItemActivate += new System.EventHandler(this.ItemActivateEventHandler);            
        }

        /// <summary>
        /// Called by the wizard when the user moves forward onto this page; all setup work is done
        /// in onPage.
        /// </summary>
        public override void EnterForward()
        {
            onPage();
        }

        /// <summary>
        /// Disables every wizard button while the job tree is built; generateTreeViewData turns
        /// navigation back on when it ends. Simulate stays off until the background build enables
        /// it.
        /// </summary>
        public void onPage()
        {
            if (!isInitialised)
            {
                initSaveBox();
            }
            RaiseButtonChangeRequest(this, new ButtonChangeRequestEventArgs(EDSL.Controls.Wizard.WizardForm.TWizardsButtons.None));
            btnSimulate.Enabled = false;
            // Refreshes the output list and starts the background tree build; the order matters
            // because the list uses the zone settings before the jobs are created.
            populateTreeView();

            tvSimulate.Enabled = true;

            // Created here rather than in the constructor, so it must exist before any
            // job-finished event can call Invoke with it.
            startNewCalcHandler = new startNewCalcDelegate(startJobDelegateMethod);
        }

        /// <summary>
        /// Keeps the path column filling the rest of the control; for a width of 703 the path
        /// column becomes 483 pixels.
        /// </summary>
        private void SizeChangedEventHandler(object sender, EventArgs e)
        {
            lstvwSaveFiles.Columns[1].Width = this.Width - 220;
        }

        /// <summary>
        /// The second ListViewItem argument is the image index. guessFilePaths then fills the paths
        /// that UpdateRelevantJobsList shows next to each item.
        /// </summary>
        public void initSaveBox()
        {
            //name
            this.colDaylightFactor = new ListViewItem("Daylight Factor", 0);
            this.colDaylightDistribution = new ListViewItem("Daylight Distribution", 1);
            this.colEquivalentFirstZone = new ListViewItem("Equivalent First Zone", 2);
            this.colVerticalSkyComponent = new ListViewItem("Vertical Sky Component", 3);
            this.colpermanentOvershadowing = new ListViewItem("Permanent Overshadowing", 4);
            this.colAnnualProbableSunlightHours = new ListViewItem("Annual Probable Sunlight Hours", 5);
            this.colResultsFile = new ListViewItem("Results File", 6);

            guessFilePaths();          

            this.isInitialised = true;
        }

        /// <summary>
        /// Builds a default path for each output file in the proposed document's folder, with a
        /// timestamp so repeated runs don't overwrite earlier files.
        /// </summary>
        private void guessFilePaths()
        {
            //external values
            if (data.ProposedT3D == null) return; //experimental fix, has to do with the fact that guessFilePaths sometimes get called too early
            // The output folder comes from the proposed document, while the results-file name
            // below comes from the existing document.
            string basePath = System.IO.Path.GetDirectoryName(data.ProposedT3D.FilePath);
            //internal values
            string templateDD = "Daylight Distribution";
            // For example, a base folder C:\proj gives C:\proj\Daylight Factor <timestamp>.csv.
            string templateDF = "Daylight Factor";
            string templateEFZ = "Equivalent First Zone";
            string templatePO = "Permanent Overshadowing";
            string templateVSC = "Vertical Sky Component";
            string templateAPSH = "Annual Probable Sunlight Hours";
            //fetch file Names
            string resultsName = System.IO.Path.GetFileNameWithoutExtension(data.ExistingT3D.FilePath);
            //timestamp
            String timestamp = DateTime.Now.ToString("dd-MM-yy HH-mm");
            //calculating names
            this.pathDD = System.IO.Path.Combine(basePath, templateDD + " " + timestamp + ".csv");
            this.pathDF = System.IO.Path.Combine(basePath, templateDF + " " + timestamp + ".csv");
            this.pathEFZ = System.IO.Path.Combine(basePath, templateEFZ + " " + timestamp + ".csv");
            this.pathPO = System.IO.Path.Combine(basePath, templatePO + " " + timestamp + ".csv");
            this.pathVSC = System.IO.Path.Combine(basePath, templateVSC + " " + timestamp + ".csv");
            this.pathAPSH = System.IO.Path.Combine(basePath, templateAPSH + " " + timestamp + ".csv");
            // The results file uses the existing model's name plus the timestamp and the
            // DAResultDocument extension, not .csv.
            this.pathResultsFile = System.IO.Path.Combine(basePath, resultsName + " " + timestamp + DAResultDocument.docExtension);
            //some internal stuffs
            this.textBoxBasePath.Text = basePath;
            //writing it all back into data
            this.data.OutputPaths.PathDD = this.pathDD;
            // data.OutputPaths is where generateCSVFiles reads the paths, so these assignments
            // decide where files are written.
            this.data.OutputPaths.PathDF = this.pathDF;
            this.data.OutputPaths.PathEFZ = this.pathEFZ;
            this.data.OutputPaths.PathPO = this.pathPO;
            this.data.OutputPaths.PathVSC = this.pathVSC;
            this.data.OutputPaths.PathAPSH = this.pathAPSH;
            this.data.OutputPaths.PathResultsFile = this.pathResultsFile;
        }


        /// <summary>
        /// here be code for changing the files to write to
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void ItemActivateEventHandler(object sender, EventArgs e)
        {
            // Designer code sets Activation to OneClick, so one click on an item runs this. Each
            // branch opens a save dialog seeded with the current path and, unless the user
            // cancels, updates data.OutputPaths, the local field and the list's path column.
            if (((ListView)sender).FocusedItem == colDaylightFactor)
            {
                //DaylightFactor file name selected
                String myPath = getPath(data.OutputPaths.PathDF);
                if (myPath != null)
                {
                    this.data.OutputPaths.PathDF = myPath;
                    this.pathDF = myPath;
                    ListViewItem curItem = ((ListView)sender).FocusedItem;
                    // Sub-item 1 is the path column; UpdateRelevantJobsList always leaves exactly
                    // one path sub-item on listed items, so removing it and adding the new path
                    // keeps it at index 1.
                    curItem.SubItems.RemoveAt(1);
                    curItem.SubItems.Add(myPath);

                }
                
            }
            else if (((ListView)sender).FocusedItem == colDaylightDistribution)
            {
                //DaylightDistribution file name selected
                String myPath = getPath(data.OutputPaths.PathDD);
                if (myPath != null)
                {
                    this.data.OutputPaths.PathDD = myPath;
                    this.pathDD = myPath;
                    ListViewItem curItem = ((ListView)sender).FocusedItem;
                    curItem.SubItems.RemoveAt(1);
                    curItem.SubItems.Add(myPath);
                }
            }
            else if (((ListView)sender).FocusedItem == colEquivalentFirstZone)
            {
                //EquivalentFirstZone file name selected
                String myPath = getPath(data.OutputPaths.PathEFZ);
                if (myPath != null)
                {
                    this.data.OutputPaths.PathEFZ = myPath;
                    this.pathEFZ = myPath;
                    ListViewItem curItem = ((ListView)sender).FocusedItem;
                    curItem.SubItems.RemoveAt(1);
                    curItem.SubItems.Add(myPath);
                }
            }
            else if (((ListView)sender).FocusedItem == colVerticalSkyComponent)
            {
                //VerticalSkyComponent file name selected
                String myPath = getPath(data.OutputPaths.PathVSC);
                if (myPath != null)
                {
                    this.data.OutputPaths.PathVSC = myPath;
                    this.pathVSC = myPath;
                    ListViewItem curItem = ((ListView)sender).FocusedItem;
                    curItem.SubItems.RemoveAt(1);
                    curItem.SubItems.Add(myPath);
                }
            }
            else if (((ListView)sender).FocusedItem == colpermanentOvershadowing)
            {
                //permanentOvershadowing file name selected
                String myPath = getPath(data.OutputPaths.PathPO);
                if (myPath != null)
                {
                    this.data.OutputPaths.PathPO = myPath;
                    this.pathPO = myPath;
                    ListViewItem curItem = ((ListView)sender).FocusedItem;
                    curItem.SubItems.RemoveAt(1);
                    curItem.SubItems.Add(myPath);
                }
            }
            else if (((ListView)sender).FocusedItem == colAnnualProbableSunlightHours)
            {
                //AnnualProbableSunlightHours file name selected
                String myPath = getPath(data.OutputPaths.PathAPSH);
                if (myPath != null)
                {
                    this.data.OutputPaths.PathAPSH = myPath;
                    this.pathAPSH = myPath;
                    ListViewItem curItem = ((ListView)sender).FocusedItem;
                    curItem.SubItems.RemoveAt(1);
                    curItem.SubItems.Add(myPath);
                }
            }
            else if (((ListView)sender).FocusedItem == colResultsFile)
            {
                //Results file name selected
                String myPath = getPath(data.OutputPaths.PathResultsFile);
                if (myPath != null)
                {
                    this.data.OutputPaths.PathResultsFile = myPath;
                    this.pathResultsFile = myPath;
                    ListViewItem curItem = ((ListView)sender).FocusedItem;
                    curItem.SubItems.RemoveAt(1);
                    curItem.SubItems.Add(myPath);
                }
            }
        }

        /// <summary>
        /// Returns the chosen file name, or null if the dialog is closed without OK, and callers
        /// then keep the old path. The dialog starts in the default path's folder with its file
        /// name filled in.
        /// </summary>
        public String getPath(String defaultName)
        {
            SaveFileDialog saveFileDialog = new SaveFileDialog();
            saveFileDialog.FileName = FileNameFromPath(defaultName);
            saveFileDialog.InitialDirectory = FolderPathFromString(defaultName);
            saveFileDialog.Filter = "CSV Files (*.csv)|*.csv";

            if (saveFileDialog.ShowDialog() == DialogResult.OK)
            {
                return saveFileDialog.FileName;
            }
            return null;
        }

        /// <summary>
        /// A new model is made on every entry to the page, so nodes from an earlier visit are
        /// dropped before the background thread adds new ones.
        /// </summary>
        private void populateTreeView()
        {
            tvModelField = new TreeModel();
            tvSimulate.Model = tvModelField;
            UpdateRelevantJobsList();
            // Building the jobs copies whole documents, so it runs off the UI thread; the thread
            // ends by enabling Simulate and the navigation buttons.
            backgroundThread = new Thread(generateTreeViewData);
            backgroundThread.Start();
        }

        /// <summary>
        /// Marks the build as cancelled and aborts the tree thread if it is still running, so it
        /// does not touch a control whose handle is gone.
        /// </summary>
        protected override void OnHandleDestroyed(EventArgs e)
        {
            requestCancelledField = true;
            if (backgroundThread != null && backgroundThread.IsAlive)
                backgroundThread.Abort();
        }

        /// <summary>
        /// Runs on backgroundThread: rebuilds data's job list from the current zone choices and
        /// adds a tree node pair for each calculation group, then one for the results file. When
        /// neither document is loaded it just restores navigation and returns, leaving Simulate
        /// disabled.
        /// </summary>
        private void generateTreeViewData()
        {
            if (data.ExistingT3D == null && data.ProposedT3D == null)
            {
                RaiseButtonChangeRequest(this, new ButtonChangeRequestEventArgs(WizardForm.TWizardsButtons.Next | WizardForm.TWizardsButtons.Previous | WizardForm.TWizardsButtons.Popup));
                return;
            }
            if (data.JobObjects != null)
            {
                // Clears jobs from an earlier visit so a second build does not run the same
                // calculations twice.
                data.ClearJobObjects();
            }
            List<IZoneTreeViewRepresentation> listRepresentations = new List<IZoneTreeViewRepresentation>();
            foreach (IZoneTreeViewRepresentation rep in data.ZonePairs)
            {
                listRepresentations.Add(rep);
            }
            foreach (IZoneTreeViewRepresentation rep in data.ZoneSingles)
            {
                listRepresentations.Add(rep);
            }

            // Zone pairs and single zones are both passed in, and each resulting calc pair becomes
            // one Existing/Proposed daylight calculation.
            List<DaylightCalcPair> calcPairs = DaylightCalcPair.GenerateDaylightCalcPairs(listRepresentations);

            //for each zone pair (existing. proposed) we need to center their floors at 0,0,0
            //we shall also center T3D files, to make them export-ready
            foreach (DaylightCalcPair calcPair in calcPairs)
            {
                // Calc pairs with no zones on either side give no jobs and no node.
                if (calcPair.Existing.Zones.Count == 0 && calcPair.Proposed.Zones.Count == 0)
                {
                    continue;
                }

                // Each calc pair gets its own copies of the documents, so a change of document on
                // one pair's zone group does not affect the originals or the other pairs.
                T3DDocument ExistingT3DCentered = null;
                T3DDocument ProposedT3DCentered = null;

                if (data.ExistingT3D != null)
                {
                    ExistingT3DCentered = data.ExistingT3D.getCopy(T3DType.Existing);
                }
                if (data.ProposedT3D != null)
                {
                    ProposedT3DCentered = data.ProposedT3D.getCopy(T3DType.Proposed);
                }
                
                //normally in-place transform of current t3ds, but because we're doing three jobs off-the-same file, we need to save up memory by sharing basic information between jobs
                //we will also have to create job objects with dependencies.
                if (data.ExistingT3D != null) {
                    calcPair.Existing.T3DDocumentChange(ExistingT3DCentered);
                }
                if (data.ProposedT3D != null) {
                    calcPair.Proposed.T3DDocumentChange(ProposedT3DCentered);
                }

                jobject JobDFExisting = null;
                jobject JobDFProposed = null;

                // A side gets a job only if it has zones, so a pair may show just Existing or just
                // Proposed.
                if (calcPair.Existing.Zones.Count > 0)
                {
                    JobDFExisting = new jobjectSingleCalc(ExistingT3DCentered, calcPair.Existing);
                }
                if (calcPair.Proposed.Zones.Count > 0)
                {
                    JobDFProposed = new jobjectSingleCalc(ProposedT3DCentered, calcPair.Proposed);
                }

                if (JobDFExisting != null)
                {
                    data.addJobObject(JobDFExisting);
                }
                if (JobDFProposed != null)
                {
                    data.addJobObject(JobDFProposed);
                }

                nodeDaylightCalculation nodeExisting = null;
                nodeDaylightCalculation nodeProposed = null;

                if (JobDFExisting != null)
                {
                    nodeExisting = new nodeDaylightCalculation("Existing", JobDFExisting);
                }
                if (JobDFProposed != null)
                {
                    nodeProposed = new nodeDaylightCalculation("Proposed", JobDFProposed);
                }

                nodeDaylightCalculationPair pair = new nodeDaylightCalculationPair(nodeExisting, nodeProposed);

                if (JobDFExisting != null)
                {
                    // The pair node listens to its jobs' property changes, so its display can
                    // follow them.
                    JobDFExisting.PropertyChanged += pair.jobjectPropertyChangedEventHandler;
                }
                if (JobDFProposed != null)
                {
                    JobDFProposed.PropertyChanged += pair.jobjectPropertyChangedEventHandler;
                }


                tvModelField.Nodes.Add(pair);
            }

            //Permanent Overshadowing
            DaylightCalculationSettings settingsPOExisting = new DaylightCalculationSettings(settings.PermanentOvershadowing);
            // Permanent overshadowing gets one job per side, covering every zone marked POON, made
            // from a fresh copy of each document.
            DaylightCalculationSettings settingsPOProposed = new DaylightCalculationSettings(settings.PermanentOvershadowing);

            T3DDocument ExistingPOT3DCentered = null;
            T3DDocument ProposedPOT3DCentered = null;

            if (data.ExistingT3D != null)
            {
                ExistingPOT3DCentered = data.ExistingT3D.getCopy(T3DType.Existing);
            }
            if (data.ProposedT3D != null)
            {
                ProposedPOT3DCentered = data.ProposedT3D.getCopy(T3DType.Proposed);
            }

            List<IZoneTreeViewRepresentation> listPORepresentations = new List<IZoneTreeViewRepresentation>();
            foreach (IZoneTreeViewRepresentation rep in data.ZoneITreeviewRepresentations)
            {
                if (rep.Settings.POON) listPORepresentations.Add(rep);
            }
            if (listPORepresentations.Count > 0)
            {
                foreach (IZoneTreeViewRepresentation rep in listPORepresentations)
                {
                    string zoneName = rep.Name;

                    //add to list, continue
                    if (ExistingPOT3DCentered != null && ExistingPOT3DCentered.getZone(zoneName) != null)
                    {
                        settingsPOExisting.addZone(ExistingPOT3DCentered.getZone(zoneName), CalculationTypes.permanentOvershadowing);
                    }
                    if (ProposedPOT3DCentered != null && ProposedPOT3DCentered.getZone(zoneName) != null)
                    {
                        settingsPOProposed.addZone(ProposedPOT3DCentered.getZone(zoneName), CalculationTypes.permanentOvershadowing);
                    }
                }
                jobjectPermOversh JobPOExisting = new jobjectPermOversh(ExistingPOT3DCentered, settingsPOExisting);
                jobjectPermOversh JobPOProposed = new jobjectPermOversh(ProposedPOT3DCentered, settingsPOProposed);

                // Both jobs are always built, but a side with no matching zones is neither added
                // to data nor shown in the tree.
                if (JobPOExisting.calcSettings.Zones.Count > 0)
                {
                    data.addJobObject(JobPOExisting);
                }
                if (JobPOProposed.calcSettings.Zones.Count > 0)
                {
                    data.addJobObject(JobPOProposed);
                }

                nodeDaylightCalculation nodeExisting = null;
                if (JobPOExisting.calcSettings.Zones.Count > 0)
                {
                    nodeExisting = new nodeDaylightCalculation("Existing", JobPOExisting);
                }

                nodeDaylightCalculation nodeProposed = null;
                if (JobPOProposed.calcSettings.Zones.Count > 0)
                {
                    nodeProposed = new nodeDaylightCalculation("Proposed", JobPOProposed);
                }

                nodeDaylightCalculationPair pairPO = new nodeDaylightCalculationPair(nodeExisting, nodeProposed);

                tvModelField.Nodes.Add(pairPO);
            }

            //vsc
            List<string> listVSC = new List<string>();
            foreach (IZoneTreeViewRepresentation rep in data.ZoneITreeviewRepresentations)
            {
                // Vertical sky component follows the same pattern as overshadowing, except that
                // both jobs and nodes are always added once any zone has VSCON set, even if one
                // side gets no zones.
                if (rep.Settings.VSCON) listVSC.Add(rep.Name);
            }

            if (listVSC.Count > 0)
            {
                DaylightCalculationSettings settingsVSCExisting = new DaylightCalculationSettings(settings.VerticalSkyComponent);
                DaylightCalculationSettings settingsVSCProposed = new DaylightCalculationSettings(settings.VerticalSkyComponent);
                T3DDocument ExistingVSCT3DCentered = data.ExistingT3D.getCopy(T3DType.Existing);
                T3DDocument ProposedVSCT3DCentered = data.ProposedT3D.getCopy(T3DType.Proposed);

                foreach (string zoneName in listVSC)
                {
                    //add to list, continue
                    if (ExistingVSCT3DCentered.getZone(zoneName) != null)
                    {
                        settingsVSCExisting.addZone(ExistingVSCT3DCentered.getZone(zoneName), CalculationTypes.VerticalSkyComponent);
                    }
                    if (ProposedVSCT3DCentered.getZone(zoneName) != null)
                    {
                        settingsVSCProposed.addZone(ProposedVSCT3DCentered.getZone(zoneName), CalculationTypes.VerticalSkyComponent);
                    }
                }
                jobjectVSCCalc JobVSCExisting = new jobjectVSCCalc(ExistingVSCT3DCentered, settingsVSCExisting);
                jobjectVSCCalc JobVSCProposed = new jobjectVSCCalc(ProposedVSCT3DCentered, settingsVSCProposed);
                nodeDaylightCalculation nodeExisting = new nodeDaylightCalculation("Existing", JobVSCExisting);
                nodeDaylightCalculation nodeProposed = new nodeDaylightCalculation("Proposed", JobVSCProposed);
                nodeDaylightCalculationPair pairVSC = new nodeDaylightCalculationPair(nodeExisting, nodeProposed);

                data.addJobObject(JobVSCExisting);
                data.addJobObject(JobVSCProposed);

                tvModelField.Nodes.Add(pairVSC);
            }

            //apsh
            List<string> listAPSH = new List<string>();
            foreach (IZoneTreeViewRepresentation rep in data.ZoneITreeviewRepresentations)
            {
                // Annual probable sunlight hours follows the same pattern as VSC, with both jobs
                // always added.
                if (rep.Settings.APSHON) listAPSH.Add(rep.Name);
            }

            if (listAPSH.Count > 0)
            {
                DaylightCalculationSettings settingsAPSHExisting = new DaylightCalculationSettings(settings.AnnualProbableSunlightHours);
                DaylightCalculationSettings settingsAPSHProposed = new DaylightCalculationSettings(settings.AnnualProbableSunlightHours);
                T3DDocument ExistingAPSHT3DCentered = data.ExistingT3D.getCopy(T3DType.Existing);
                T3DDocument ProposedAPSHT3DCentered = data.ProposedT3D.getCopy(T3DType.Proposed);

                foreach (string zoneName in listAPSH)
                {
                    //add to list, continue
                    if (ExistingAPSHT3DCentered.getZone(zoneName) != null)
                    {
                        settingsAPSHExisting.addZone(ExistingAPSHT3DCentered.getZone(zoneName), CalculationTypes.AnnualProbableSunlightHours);
                    }
                    if (ProposedAPSHT3DCentered.getZone(zoneName) != null)
                    {
                        settingsAPSHProposed.addZone(ProposedAPSHT3DCentered.getZone(zoneName), CalculationTypes.AnnualProbableSunlightHours);
                    }
                }
                jobjectAPSH JobAPSHExisting = new jobjectAPSH(ExistingAPSHT3DCentered, settingsAPSHExisting);
                jobjectAPSH JobAPSHProposed = new jobjectAPSH(ProposedAPSHT3DCentered, settingsAPSHProposed);
                nodeDaylightCalculation nodeExisting = new nodeDaylightCalculation("Existing", JobAPSHExisting);
                nodeDaylightCalculation nodeProposed = new nodeDaylightCalculation("Proposed", JobAPSHProposed);
                nodeDaylightCalculationPair pairAPSH = new nodeDaylightCalculationPair(nodeExisting, nodeProposed);

                data.addJobObject(JobAPSHExisting);
                data.addJobObject(JobAPSHProposed);

                tvModelField.Nodes.Add(pairAPSH);
            }

            //JOBCLASS NEW
            jobjectResultsFile resultsJob = new jobjectResultsFile();
            // The results job depends on every job in data.JobObjects at this point, so it must be
            // created after all the calculation jobs are added.
            resultsJob.setDependencies(data.JobObjects);
            this.resultsExtractionJob = resultsJob;
            // It has the page's own repaint and finish handlers; its finish event also reaches
            // jobFinishedEventHandler.
            resultsExtractionJob.PropertyChanged += new jobject.PropertyChangedEventHandler(this.propertyChangedEventHandler);
            resultsExtractionJob.JobFinished += new jobject.JobFinishedEventHandler(this.jobFinishedEventHandler);
            nodeDaylightCalculation nodeResultsFile = new nodeDaylightCalculation("Save Results File", resultsJob);
            tvModelField.Nodes.Add(nodeResultsFile);

            //ugly "thread-safe" setting of btnSimulate.Enabled status.
            if (this.btnSimulate.InvokeRequired)
            {
                // Control properties must be set on the control's own thread; Invoke blocks this
                // thread until the UI thread has applied the change.
                this.Invoke((MethodInvoker)(() => btnSimulate.Enabled = true));
            }
            else
            {
                this.btnSimulate.Enabled = true;
            }

            //setting treeview enabled?
            if (this.tvSimulate.InvokeRequired)
            {
                this.Invoke((MethodInvoker)(() => tvSimulate.Enabled = true));
            }
            else
            {
                this.tvSimulate.Enabled = true;
            }
            //expanding all nodes
            if (this.tvSimulate.InvokeRequired)
            {
                this.Invoke((MethodInvoker)(() => tvSimulate.ExpandAll()));
            }
            else
            {
                this.tvSimulate.ExpandAll();
            }

            // If the handle was destroyed during the build, the wizard is not asked to turn
            // navigation back on.
            if (requestCancelledField)
                return;

            RaiseButtonChangeRequest(this, new ButtonChangeRequestEventArgs(WizardForm.TWizardsButtons.Previous | WizardForm.TWizardsButtons.Next | WizardForm.TWizardsButtons.Popup));
        }

        /// <summary>
        /// Locks the output list and base-folder button for the run so the paths read by
        /// generateCSVFiles can't change, clears floor areas on every zone of both documents, then
        /// starts the jobs.
        /// </summary>
        private void btnSimulate_Click(object sender, EventArgs e)
        {
            if (data.JobObjects != null)
            {
                btnSimulate.Enabled = false;
                lstvwSaveFiles.Enabled = false;
                buttonBasePath.Enabled = false;

                foreach (Zone curZone in data.ExistingT3D.Zones.Values)
                {
                    curZone.ClearFloorArea();
                }
                foreach (Zone curZone in data.ProposedT3D.Zones.Values)
                {
                    curZone.ClearFloorArea();
                }

                startCalcs();
            }
        }

        private void startCalcs()
        {
            // Reset so the post-processing worker can start again for this run.
            this.postProcessingStarted = false;
            // All wizard buttons stay off until processResultsFinished turns them back on.
            RaiseButtonChangeRequest(this, new ButtonChangeRequestEventArgs(EDSL.Controls.Wizard.WizardForm.TWizardsButtons.None));
            //subscribe to the completion of all job
            //assign a job to each free thread.
            foreach (jobject job in data.JobObjects)
            {
                // Each job reports progress and completion to this page; the finish handler is
                // what starts the jobs not launched below.
                job.PropertyChanged += this.propertyChangedEventHandler;
                job.JobFinished += this.jobFinishedEventHandler;
            }

            // The thread limit is read from a machine-level environment variable; a missing or
            // non-numeric value falls back to the processor count.
            string maxThreads = Environment.GetEnvironmentVariable("TAS_MAX_THREADS", EnvironmentVariableTarget.Machine);
            int maxThreadsInt = 1;
            if (!Int32.TryParse(maxThreads, out maxThreadsInt))
            {
                maxThreadsInt = Environment.ProcessorCount;
            }

            // Each pass starts the first job whose IsStarted is false, so with a limit of 4 and 10
            // jobs, four jobs start here and the other six wait for finish events. A parsed value
            // of 0 or less starts no job here.
            for (int i = 0; i < maxThreadsInt ; i++) //get max
            {
                foreach (jobject job in data.JobObjects)
                {
                    if (!job.IsStarted)
                    {
                        job.start();
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Repaints the tree at most once every 500 ms: with a last repaint at 1000 ms, events at
        /// 1200 and 1400 are ignored and one at 1600 repaints.
        /// </summary>
        private void propertyChangedEventHandler()
                {
                    long now = (System.DateTime.Now.Ticks/10000);
                    if (now > this.timeLastField + 500)
                    {
                        this.timeLastField = now;
                if (this.tvSimulate.InvokeRequired)
                {
                    this.Invoke((MethodInvoker) (() => tvSimulate.Invalidate()));
                    return;
                }
                else {
                    this.tvSimulate.Invalidate();
                }
                Console.WriteLine(@"treeview invalidated");
            }
        }
        /// <summary>
        /// Invoked through startNewCalcHandler so a waiting job is started on the control's thread.
        /// </summary>
        private void startJobDelegateMethod(jobject job) {
            job.start();
        }

        /// <summary>
        /// Runs after any job finishes. Under a lock on the job list it starts the first job that
        /// is not started and whose dependencies are finished, then launches post-processing once
        /// every job is finished.
        /// </summary>
        private void jobFinishedEventHandler() {
            Console.WriteLine(@"Main Job Finished.");
            bool allFinished = true;
            lock (data.JobObjects)
            {
                foreach (jobject singleJob in data.JobObjects)
                {
                    if (!singleJob.IsFinished)
                    {
                        allFinished = false;
                    }
                    if (!singleJob.IsStarted)
                    {
                        if (singleJob.allDependenciesFinished())
                        {
                            // That job has not finished, so allFinished is already false when the
                            // loop stops; each finish event starts at most one new job.
                            this.Invoke(this.startNewCalcHandler,singleJob);
                            break; //out of the foreach loop, the new job will take care of it
                        }
                    }
                }
                // Several finish events can see every job done, so postProcessingStarted lets only
                // the first start the worker.
                if (allFinished && !this.postProcessingStarted)
                {
                    this.postProcessingStarted = true;
                    BackgroundWorker bw = new BackgroundWorker();
                    bw.DoWork += this.processResultsAsync;
                    bw.RunWorkerCompleted += this.processResultsFinished;
                    bw.RunWorkerAsync();
                }

                this.tvSimulate.Invalidate();
            }
        }

        /// <summary>
        /// Runs on the BackgroundWorker thread so merging and CSV writing don't run in the finish
        /// handler.
        /// </summary>
        private void processResultsAsync(object sender, DoWorkEventArgs e)
        {
            this.processResults();
        }

        /// <summary>
        /// Turns navigation back on along with Finish and Cancel, shows any reporting-stage log
        /// entries, then reports an exception thrown by processResults, which the worker passes in
        /// e.Error.
        /// </summary>
        private void processResultsFinished(object sender, RunWorkerCompletedEventArgs e)
        {
            this.RaiseButtonChangeRequest(this, new ButtonChangeRequestEventArgs(WizardForm.TWizardsButtons.Next | WizardForm.TWizardsButtons.Previous | WizardForm.TWizardsButtons.Popup | WizardForm.TWizardsButtons.Finish | WizardForm.TWizardsButtons.Cancel));
            showLogViewer();

            if (e.Error != null)
            {
                MessageBox.Show("Failed to process results:\n"+e.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }


        }

        private void processResults()
        {
            // Holds the same lock as jobFinishedEventHandler, so no finish event scans the job
            // list while results are merged.
            lock (data.JobObjects)
            {
                foreach (jobject job in data.JobObjects)
                {
                    // Jobs in error are not merged, so their zones add nothing to the CSV files.
                    if (!job.IsError)
                    {
                        Console.WriteLine(@"Parent merge.");
                        job.parentMerge();
                    }
                }

                // CSVs are written from the merged results, and only then is the results-file job
                // started, so it runs last.
                generateCSVFiles();

                this.resultsExtractionJob.start();
            }
        }

        /// <summary>
        /// Groups every zone of both loaded documents by result type and by zone name, then writes
        /// one CSV per result type that has any zones, to the path in data.OutputPaths.
        /// </summary>
        private void generateCSVFiles()
        {
            Dictionary<String,ZonePair> DaylightFactorZonePairs = new Dictionary<String, ZonePair>();
            Dictionary<String,ZonePair> EquivalentFirstZonePairs = new Dictionary<String, ZonePair>();
            Dictionary<String, ZonePair> permanentOvershadowingPairs = new Dictionary<String, ZonePair>();
            Dictionary<String,ZonePair> DaylightDistributionPairs = new Dictionary<String, ZonePair>();
            Dictionary<String,ZonePair> VerticalSkyComponentPairs = new Dictionary<String, ZonePair>();
            Dictionary<String,ZonePair> AnnualProbableSunlightHoursPairs = new Dictionary<String, ZonePair>();

            //generating dictionaries
            List<Zone> allZones = new List<Zone>();
            allZones.AddRange(data.ExistingT3D.Zones.Values);
            allZones.AddRange(data.ProposedT3D.Zones.Values);
            foreach (Zone curZone in allZones)
            {
                if (curZone.DaylightResults.DaylightFactorGrid != null)
                {
                    this.addmergeZonePairs(DaylightFactorZonePairs, curZone);
                }

                if (curZone.DaylightResults.EquivalentFirstZone != null)
                {
                    this.addmergeZonePairs(EquivalentFirstZonePairs, curZone);
                }

                if (curZone.DaylightResults.hasPOResults)
                {
                    this.addmergeZonePairs(permanentOvershadowingPairs, curZone);
                }

                if (curZone.DaylightResults.DaylightDistributionGrid != null)
                {
                    this.addmergeZonePairs(DaylightDistributionPairs, curZone);
                }

                // A zone counts for VSC if at least one of its windows has a VSC value.
                if (curZone.hasWindowData) {
                    bool isVSCResult = false;
                    foreach (Window curWindow in curZone.Windows.Values) {
                        if (curWindow.VSC.HasValue) {
                            isVSCResult = true;
                            break;
                        }
                    }
                    if (isVSCResult) {
                        this.addmergeZonePairs(VerticalSkyComponentPairs, curZone);
                    }
                }

                // A zone counts for APSH if at least one of its windows has an annual sunny hours
                // count.
                if (curZone.hasWindowData) {
                    bool isAPSHResult = false;
                    foreach (Window curWindow in curZone.Windows.Values) {
                        if (curWindow.APSH.AnnualSunnyHoursCount.HasValue) {
                            isAPSHResult = true;
                            break;
                        }
                    }
                    if (isAPSHResult) {
                        this.addmergeZonePairs(AnnualProbableSunlightHoursPairs, curZone);
                    }
                }
            }

            // The CSV writer reports progress through this static event; postProgress shows it on
            // the progress bar.
            CSVFactory.postProgrssUpdateEvent += new CSVFactory.postProgressUpdateEventHandler(this.postProgress);

            //generating CSVs
            if (DaylightFactorZonePairs.Count > 0)
            {
                CSVFactory.CreateAverageDaylightFactorCSV(DaylightFactorZonePairs, data.OutputPaths.PathDF);
            }

            if (DaylightDistributionPairs.Count > 0)
            {
                CSVFactory.CreateDaylightDistributionCSV(DaylightDistributionPairs, data.OutputPaths.PathDD);
            }

            if (permanentOvershadowingPairs.Count > 0) 
            {
                CSVFactory.CreatepermanentOvershadowingCSV(permanentOvershadowingPairs, data.OutputPaths.PathPO);
            }

            if (VerticalSkyComponentPairs.Count > 0) 
            {
                CSVFactory.createVerticalSkyComponentCSV (VerticalSkyComponentPairs, data.OutputPaths.PathVSC);
            }

            if (AnnualProbableSunlightHoursPairs.Count > 0) 
            {
                CSVFactory.createAnnualProbableSunlightHoursCSV(AnnualProbableSunlightHoursPairs, data.OutputPaths.PathAPSH);
            }

            if (EquivalentFirstZonePairs.Count > 0)
            {
                CSVFactory.CreateEquivalentFirstZoneCSV(EquivalentFirstZonePairs, data.OutputPaths.PathEFZ, this.settings.EFZCalculationMethod);
            }

            // An empty message hides the progress bar once the files are written.
            this.postProgress("",0);
        }

        /// <summary>
        /// Puts a zone into the pair stored under its name, in the Existing or Proposed slot
        /// according to its document's model type. With two zones both named Kitchen, one from each
        /// document, the dictionary ends up with one pair holding both. If a slot is already filled
        /// the first zone is kept.
        /// </summary>
        private void addmergeZonePairs(Dictionary<String, ZonePair> zonePairs, Zone curZone)
        {
            ZonePair curPair = null;
            if (zonePairs.ContainsKey(curZone.Name)) 
            {
                curPair = zonePairs[curZone.Name];
            }
            else
            {
                curPair = new ZonePair(null, null);
            }
            if (curZone.ParentDocument.ModelType == T3DType.Existing)
            {
                if (curPair.ExistingZone == null)
                {
                    curPair.ExistingZone = curZone;
                }
            }
            else {
                if (curPair.ProposedZone == null) {
                    curPair.ProposedZone = curZone;
                }
            }
            if (!zonePairs.ContainsKey(curZone.Name)) 
            {
                zonePairs.Add(curZone.Name, curPair);
            }
        }

        /// <summary>
        /// Opens the log viewer as a modal dialog only if the reporting stage logged at least one
        /// entry.
        /// </summary>
        private void showLogViewer()
        {
            if (MsgLog.getLog().EntryCount(Stage.Reporting) > 0)
            {
                LogViewer logViewer = new LogViewer(MsgLog.getLog(), Stage.Reporting);
                logViewer.StartPosition = FormStartPosition.CenterParent;
                logViewer.ShowDialog();
            }
        }

        /// <summary>
        /// Resets text and value and shows the bar in marquee style; postProgress calls this
        /// through Invoke.
        /// </summary>
        private void enableStatusBar()
        {
            this.tpbar.CustomText = "";
            this.tpbar.Value = 0;
            this.tpbar.Style = ProgressBarStyle.Marquee;
            this.tpbar.Visible = true;
        }

        private void disableStatusBar()
        {
            this.tpbar.Visible = false;
        }

        /// <summary>
        /// Shows CSV progress on the text progress bar. An empty message hides a visible bar and
        /// returns. A negative value shows marquee at 0, above 100 is capped at 100, and updates
        /// come at most every 500 ms, except that a value of 100 is always shown.
        /// </summary>
        private void postProgress(string message, int value)
        {
            if (message == "" && this.statusBarEnabled)
            {
                this.tpbar.Invoke((MethodInvoker) (() => disableStatusBar()));
                this.statusBarEnabled = false;
                return;
            }
            // The bar is only turned on from a worker thread; from the control's thread the bar's
            // state is left as it is.
            if (message != "" && !this.statusBarEnabled)
            {
                if (!this.InvokeRequired)
                {
                    //we're main thread
                    //shouldn't happen
                }
                else
                {
                    this.tpbar.Invoke((MethodInvoker) (() => enableStatusBar()));
                    this.statusBarEnabled = true;
                }
            }

            ProgressBarStyle style;
            if (value < 0)
            {
                value = 0;
                style = ProgressBarStyle.Marquee;
            }
            else if (value > 100)
            {
                value = 100;
                style = ProgressBarStyle.Continuous;
            }
            else
            {
                style = ProgressBarStyle.Continuous;
            }
            // With a last update at 2000 ms, a value of 40 at 2300 ms is dropped, while 100 at
            // 2300 ms is still shown.
            if (System.DateTime.Now >= this.lastMessage.AddMilliseconds(500.0) || value == 100)
            {
                this.lastMessage = System.DateTime.Now;
                if (this.tpbar.InvokeRequired)
                {
                    // Each property is set in its own Invoke, and each call waits for the UI
                    // thread to apply it.
                    this.tpbar.Invoke((MethodInvoker)(() =>
                                           {
                                               this.tpbar.Value = value;
                                           }));
                    this.tpbar.Invoke((MethodInvoker)(() =>
                    {
                        this.tpbar.CustomText = message;
                    }));
                    this.tpbar.Invoke((MethodInvoker)(() =>
                    {
                        this.tpbar.Style = style;
                    }));
                }
                else
                {
                    //we're in main thread
                    this.tpbar.Value = value;
                    this.tpbar.CustomText = message;
                    this.tpbar.Style = style;
                }
            }
        }

        //hidden magical option to view & hide more stats
        protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
        {
            // Ctrl+D makes the hidden calculation-setting columns visible and returns true so the
            // key is not handled further.
            if (keyData == (Keys.Control | Keys.D))
            {
                colAccuracy.IsVisible = true;
                colTime.IsVisible = true;
                colGridSize.IsVisible = true;
                colAM.IsVisible = true;
                colWPH.IsVisible = true;
                colSkyType.IsVisible = true;
                colSkyAndSun.IsVisible = true;
                colCloudiness.IsVisible = true;
                colUsePanePosition.IsVisible = true;

                return true;
            } else if (keyData == (Keys.Control | Keys.Alt | Keys.A))
            {
                // Ctrl+Alt+A stops the tree build and turns navigation back on; the key still goes
                // on to the base handler.
                backgroundThread.Abort();
                this.RaiseButtonChangeRequest(this, new ButtonChangeRequestEventArgs(WizardForm.TWizardsButtons.Next | WizardForm.TWizardsButtons.Previous | WizardForm.TWizardsButtons.Popup));
            }
            return base.ProcessCmdKey(ref msg, keyData);
        }

        /// <summary>
        /// Moves the six CSV paths into the chosen folder, keeping their file names, and rewrites
        /// each list item's path column. The results-file path is not changed here. If the dialog
        /// ends with no folder selected, nothing changes.
        /// </summary>
        private void buttonBasePath_Click(object sender, EventArgs e)
        {
            DialogResult res = dialogBasePath.ShowDialog();
            if (dialogBasePath.SelectedPath != "")
            {
                String basepath = dialogBasePath.SelectedPath;
                //we have a base path, fill in the rest
                //update textbox
                textBoxBasePath.Text = basepath;
                //replace output paths
                data.OutputPaths.PathAPSH = Path.Combine(basepath, FileNameFromPath(data.OutputPaths.PathAPSH));
                //textbox
                this.pathAPSH = data.OutputPaths.PathAPSH;
                // Trimming to one sub-item and adding the path keeps the path at index 1, where
                // ItemActivateEventHandler expects it.
                while (this.colAnnualProbableSunlightHours.SubItems.Count > 1) 
                {
                    this.colAnnualProbableSunlightHours.SubItems.RemoveAt(1);
                }
                this.colAnnualProbableSunlightHours.SubItems.Add(this.pathAPSH);
                //same for the others
                data.OutputPaths.PathDD = Path.Combine(basepath, FileNameFromPath(data.OutputPaths.PathDD));
                this.pathDD = data.OutputPaths.PathDD;
                while (this.colDaylightDistribution.SubItems.Count > 1) 
                {
                    this.colDaylightDistribution.SubItems.RemoveAt(1);
                }
                this.colDaylightDistribution.SubItems.Add(this.pathDD);

                data.OutputPaths.PathDF = Path.Combine(basepath, FileNameFromPath(data.OutputPaths.PathDF));
                this.pathDF = data.OutputPaths.PathDF;
                while (this.colDaylightFactor.SubItems.Count > 1) 
                {
                    this.colDaylightFactor.SubItems.RemoveAt(1);
                }
                this.colDaylightFactor.SubItems.Add(this.pathDF);

                data.OutputPaths.PathEFZ = Path.Combine(basepath, FileNameFromPath(data.OutputPaths.PathEFZ));
                this.pathEFZ = data.OutputPaths.PathEFZ;
                while (this.colEquivalentFirstZone.SubItems.Count > 1) 
                {
                    this.colEquivalentFirstZone.SubItems.RemoveAt(1);
                }
                this.colEquivalentFirstZone.SubItems.Add(this.pathEFZ);

                data.OutputPaths.PathPO = Path.Combine(basepath, FileNameFromPath(data.OutputPaths.PathPO));
                this.pathPO = data.OutputPaths.PathPO;
                while (this.colpermanentOvershadowing.SubItems.Count > 1) 
                {
                    this.colpermanentOvershadowing.SubItems.RemoveAt(1);
                }
                this.colpermanentOvershadowing.SubItems.Add(this.pathPO);

                data.OutputPaths.PathVSC = Path.Combine(basepath, FileNameFromPath(data.OutputPaths.PathVSC));
                this.pathVSC = data.OutputPaths.PathVSC;
                while (this.colVerticalSkyComponent.SubItems.Count > 1) 
                {
                    this.colVerticalSkyComponent.SubItems.RemoveAt(1);
                }
                this.colVerticalSkyComponent.SubItems.Add(this.pathVSC);
            }
        }

        /// <summary>
        /// File name part of a path, such as "b.csv" from "/a/b.csv".
        /// </summary>
        private String FileNameFromPath(String myPath)
        {
            return Path.GetFileName(myPath);
        }

        private String FolderPathFromString(String myPath)
        {
            // "/a/b.csv" gives "/a", and "b.csv" gives "".
            return Path.GetDirectoryName(myPath);
        }

        //Code to enable/disable the appropriate boxes.
        private void UpdateRelevantJobsList() 
        {
            // Rebuilds the output list from the zone settings, adding items in a fixed order
            // (APSH, DD, DF, EFZ, VSC, PO) and the results file last, only if at least one result
            // type is in use.
            bool isAtLeastOneJobToDo = false;
            while (this.lstvwSaveFiles.Items.Count != 0)
            {
                this.lstvwSaveFiles.Items.RemoveAt(0);
                //This shouldn't need to be done, but apparently if all else fails in the GUI world, use a club
            }
            if (JobExistsAPSH()) 
            {
                // The same item objects are reused each time; each gets exactly one path sub-item
                // so its columns match the header.
                this.lstvwSaveFiles.Items.Add(this.colAnnualProbableSunlightHours);
                while (colAnnualProbableSunlightHours.SubItems.Count > 1) 
                {
                    colAnnualProbableSunlightHours.SubItems.RemoveAt(1);
                }
                colAnnualProbableSunlightHours.SubItems.Add(pathAPSH);

                isAtLeastOneJobToDo = true;
            }

            if (JobExistsDD()) 
            {
                this.lstvwSaveFiles.Items.Add(this.colDaylightDistribution);
                while (colDaylightDistribution.SubItems.Count > 1) 
                {
                    colDaylightDistribution.SubItems.RemoveAt(1);
                }
                colDaylightDistribution.SubItems.Add(pathDD);

                isAtLeastOneJobToDo = true;
            }

            if (JobExistsDF()) 
            {
                this.lstvwSaveFiles.Items.Add(this.colDaylightFactor);
                while (colDaylightFactor.SubItems.Count > 1) 
                {
                    colDaylightFactor.SubItems.RemoveAt(1);
                }
                colDaylightFactor.SubItems.Add(pathDF);

                isAtLeastOneJobToDo = true;
            }

            if (JobExistsEFZ()) 
            {
                this.lstvwSaveFiles.Items.Add(this.colEquivalentFirstZone);
                while (colEquivalentFirstZone.SubItems.Count > 1) 
                {
                    colEquivalentFirstZone.SubItems.RemoveAt(1);
                }
                colEquivalentFirstZone.SubItems.Add(pathEFZ);

                isAtLeastOneJobToDo = true;
            }

            if (JobExistsVSC()) 
            {
                this.lstvwSaveFiles.Items.Add(this.colVerticalSkyComponent);
                while (colVerticalSkyComponent.SubItems.Count > 1) 
                {
                    colVerticalSkyComponent.SubItems.RemoveAt(1);
                }
                colVerticalSkyComponent.SubItems.Add(pathVSC);

                isAtLeastOneJobToDo = true;
            }

            if (JobExistsPO()) 
            {
                this.lstvwSaveFiles.Items.Add(this.colpermanentOvershadowing);
                while (colpermanentOvershadowing.SubItems.Count > 1) 
                {
                    colpermanentOvershadowing.SubItems.RemoveAt(1);
                }
                colpermanentOvershadowing.SubItems.Add(pathPO);

                isAtLeastOneJobToDo = true;
            }

            if (isAtLeastOneJobToDo)
            {
                this.lstvwSaveFiles.Items.Add(this.colResultsFile);
                while (colResultsFile.SubItems.Count > 1)
                {
                    colResultsFile.SubItems.RemoveAt(1);
                }
                colResultsFile.SubItems.Add(this.pathResultsFile);
            }
        }

        /// <summary>
        /// Each JobExists check returns true at the first zone with its flag set and false when no
        /// zone has it, including when there are no zones.
        /// </summary>
        private bool JobExistsAPSH()
        {
            foreach (IZoneTreeViewRepresentation rep in data.ZoneITreeviewRepresentations)
            {
                if (rep.Settings.APSHON) return true;
            }
            return false;
        }

        private bool JobExistsDD()
        {
            foreach (IZoneTreeViewRepresentation rep in data.ZoneITreeviewRepresentations)
            {
                if (rep.Settings.DDON) return true;
            }
            return false;
        }

        private bool JobExistsDF()
        {
            foreach (IZoneTreeViewRepresentation rep in data.ZoneITreeviewRepresentations)
            {
                if (rep.Settings.DFON) return true;
            }
			return false;
        }

        private bool JobExistsEFZ()
        {
            foreach (IZoneTreeViewRepresentation rep in data.ZoneITreeviewRepresentations)
            {
                if (rep.Settings.EFZON) return true;
            }
			return false;
        }

        private bool JobExistsPO()
        {
            foreach (IZoneTreeViewRepresentation rep in data.ZoneITreeviewRepresentations)
            {
                if (rep.Settings.POON) return true;
            }
			return false;
        }

        private bool JobExistsVSC()
        {
            foreach (IZoneTreeViewRepresentation rep in data.ZoneITreeviewRepresentations)
            {
                if (rep.Settings.VSCON) return true;
            }
			return false;
        }

    }
}
