/*
 * Lets the user choose an existing and a proposed T3D file for the wizard and checks them before
 * the wizard moves on. Clicking either list row opens a file dialog through getFile and loads the
 * chosen file into the storage object. Once both documents are loaded, the handler compares their
 * locations and copies the existing model's latitude and longitude into the proposed model when
 * they differ. isValid then requires both documents to be loaded and each to have at least one
 * zone in use.
 */
using DaylightAnalysis;
using Microsoft.Win32;
using System;
using System.Windows.Forms;

namespace DaylightAnalysisWizard.WizardControls
{
    public partial class ctrlSelectT3Ds : ctrlBase
    {
        /// <summary>
        /// Loaded documents live in this object, not in the control, so the list rows only show
        /// their paths.
        /// </summary>
        private WizardIO storage = WizardIO.get();
        private UserSettings settings = UserSettings.get();

        public ctrlSelectT3Ds()
        {
            InitializeComponent();

            //Items
            this.lstvwSelectFiles.ItemActivate += ItemActivateEventHandler;

            this.SizeChanged += SizeChangedEventHandler;

            // Must follow InitializeComponent, which creates lstvwSelectFiles.
            initListView();            
        }

        private void initListView()
        {
            // These two rows are what ItemActivateEventHandler compares FocusedItem against to
            // tell which file is being picked.
            colExistingFilePath = new ListViewItem("Existing T3D", 0);
            colProposedFilePath = new ListViewItem("Proposed T3D", 1);

            lstvwSelectFiles.Items.Add(colExistingFilePath);
            lstvwSelectFiles.Items.Add(colProposedFilePath);

            // Each row gets exactly one sub-item, so SubItems[1] is the path cell that later code
            // overwrites.
            colProposedFilePath.SubItems.Add("Not set.");
            colExistingFilePath.SubItems.Add("Not set.");
        }

        /// <summary>
        /// Returns the chosen full path, or null when the dialog is cancelled; the first call also
        /// works out a starting folder, which later calls reuse.
        /// </summary>
        private string getFile()
        {
            // The folder lookup runs only while curDir is null; after a failure it becomes "", so
            // the lookup is not repeated.
            if (curDir == null)
            {
                try
                {
                    // OpenSubKey returns null for a missing key, so a missing key throws here and
                    // the catch runs.
                    object path = Registry.CurrentUser.OpenSubKey("Software\\CYDAFEN\\TasManager\\CurrentProject").GetValue("Path");
                    if (path != null)
                    {
                        curDir = path.ToString();
                    }
                    object obj = Registry.CurrentUser.OpenSubKey("Software\\CYDAFEN\\TasManager").GetValue("Arch", 0);
                    // The saved T3D folder replaces the registry project path only when this
                    // value, 0 if absent, equals 0 and that folder still exists on disk.
                    bool tasProject = (int)obj == 0;
                    bool dirExists = settings.LastT3DDirectory != null;
                    bool pathExists = dirExists && System.IO.Directory.Exists(settings.LastT3DDirectory);
                    if (tasProject && pathExists)
                    {
                        curDir = settings.LastT3DDirectory;
                    }
                }
                catch (Exception ex)
                {
                    System.Console.WriteLine("Tas current project path doesnt exist in registry in the expected place.");
                    curDir = "";
                    MessageBox.Show("i" + ex.ToString());
                }
            }

            OpenFileDialog fileDialog = new OpenFileDialog
            {
                Filter = "Tas3D Files (*.t3d)|*.t3d"
            };
            // An empty or stale curDir fails this check, so the dialog opens at its default
            // folder.
            if (System.IO.Directory.Exists(curDir))
            {
                fileDialog.InitialDirectory = curDir;
            }
            if (fileDialog.ShowDialog() != DialogResult.OK)
            {
                return null;
            }
            // The folder is kept for the next call and also written to the user settings.
            curDir = System.IO.Path.GetDirectoryName(fileDialog.FileName);
            settings.LastT3DDirectory = curDir;
            return fileDialog.FileName;
        }

        private void SizeChangedEventHandler(object sender, EventArgs e)
        {
            // Column 0 is fixed at 200 pixels, so the path column takes the rest; a 630-pixel
            // control gives it 400.
            lstvwSelectFiles.Columns[1].Width = this.Width - 230;
        }

        /// <summary>
        /// Requires both documents to be loaded and compares each coordinate for exact equality.
        /// </summary>
        private bool LatLongMatch()
        {
            bool bLatOk = true, bLonOk = true;

            if (storage.ExistingT3D.Latitude != storage.ProposedT3D.Latitude)
            {
                bLatOk = false;
            }
            if (storage.ExistingT3D.Longitude != storage.ProposedT3D.Longitude)
            {
                bLonOk = false;
            }
            if (!bLatOk || !bLonOk)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Fires on a single click because Activation is OneClick.
        /// </summary>
        private void ItemActivateEventHandler(object sender, EventArgs e)
        {
            if (((ListView)sender).FocusedItem == colExistingFilePath)
            {
                try
                {
                    String T3DFilePath = getFile();
                    // Cancelling the dialog closes an already loaded existing document and resets
                    // its cell; cancelling with nothing loaded does nothing.
                    if (T3DFilePath == null && storage.ExistingT3D != null)
                    {
                        storage.ExistingT3D.close(false);

                        //Display
                        colExistingFilePath.SubItems[1].Text = "Not set.";
                        return;
                    }
                    else
                    {
                        if (T3DFilePath == null)
                        {
                            return;
                        }
                    }

                    //Open the t3d file. 
                    storage.openT3D(T3DFilePath, T3DType.Existing);

                    //Display
                    colExistingFilePath.SubItems[1].Text = storage.ExistingT3D.FilePath;

                }
                catch (Exception ex)
                {
                    // A failed load only resets the cell to "Not set.", with no message box,
                    // unlike the proposed branch.
                    Console.WriteLine(ex.ToString());
                    colExistingFilePath.SubItems[1].Text = "Not set.";

                }
            }
            else if (((ListView)sender).FocusedItem == colProposedFilePath)
            {
                try
                {
                    String T3DFilePath = getFile();
                        
                    
                    // Same cancel rule as the existing branch, applied to the proposed document.
                    if (T3DFilePath == null && storage.ProposedT3D != null)
                    {
                        storage.ProposedT3D.close(false);
                        //Display
                        colProposedFilePath.SubItems[1].Text = "Not set.";
                        return;
                    }
                    else
                    {
                        if (T3DFilePath == null)
                        {
                            return;
                        }
                    }
                    storage.openT3D(T3DFilePath, T3DType.Proposed);


                    //Display
                    colProposedFilePath.SubItems[1].Text = storage.ProposedT3D.FilePath;
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex.ToString());
                    colProposedFilePath.SubItems[1].Text = "Not set.";
                    MessageBox.Show(ex.ToString());
                }
            }

            // Reached only after a load attempt, whether it succeeded or failed, because
            // cancelling returns early above.
            if(storage.ExistingT3D != null
                &&storage.ProposedT3D!=null)
            {
                bool bLatLongOk = LatLongMatch();
                if(!bLatLongOk)
                {
                    MessageBox.Show("The proposed and existing builings do not have matching latitude and/or longitudes.\nThe Existing building's latitude and longitude will be used for both models.",
                        "Model Location Mismatch", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    //set the lat/long for both the models to the lat/long of existing model so that the far_south thing works
                    storage.ProposedT3D.setLatitudeAndLongitudeInT3DFile(storage.ExistingT3D.Latitude, storage.ExistingT3D.Longitude);
                }
                // A mismatch leaves bLatLongOk false, so the warning and this notice never both
                // appear. Example: if both models are at 52 and 0, which the message calls the
                // defaults, this notice appears; if the proposed model is at 51, only the warning
                // appears.
                if(bLatLongOk 
                    && storage.ExistingT3D.Latitude==52 
                    && storage.ExistingT3D.Longitude==0)
                {
                    MessageBox.Show("The proposed and existing models use the default latitude and longitude. Ensure this is correct before proceeding.",
                       "Model Location", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }

        }

        /// <summary>
        /// Called before the wizard leaves this page; every failure shows its own message box
        /// before returning false.
        /// </summary>
        public override bool isValid()
        {
            if (storage.ExistingT3D == null || storage.ProposedT3D == null)
            {
                MessageBox.Show("Please select both an existing t3d file and a proposed t3d file to continue.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }

            bool existingHasZones = true, proposedHasZones = true;

            if (storage.ExistingT3D != null)
            {
                existingHasZones = checkDocHasAppliedZones(storage.ExistingT3D);
            }
            if (storage.ProposedT3D != null)
            {
                proposedHasZones = checkDocHasAppliedZones(storage.ProposedT3D);
            }

            // Handle no zones case
            String caseStr = null;
            // Builds one message that names whichever documents lack used zones, so a single
            // dialog covers every case.
            if(!existingHasZones && !proposedHasZones)
            {
                caseStr = "existing & proposed T3D files have";
            }
            else if(!existingHasZones)
            {
                caseStr = "existing T3D file has";
            }
            else if(!proposedHasZones)
            {
                caseStr = "proposed T3D file has";
            }

            if(caseStr != null)
            {
                MessageBox.Show("The " + caseStr + " no assigned zones. To continue, you will need to have at least one assigned zone.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }

            return true;
        }

        /// <summary>
        /// True as soon as one zone has IsUsed set; a document with no zones returns false.
        /// </summary>
        private bool checkDocHasAppliedZones(T3DDocument doc)
        {
            foreach (Zone zn in doc.Zones.Values)
            {
                if (zn.IsUsed)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
