/*
 * Hosts a WPF control inside a Windows Forms window and drives a wizard that imports an INP file
 * into a TBD and/or a .t3d file. The constructor links the form and the control, applies localized
 * captions and defaults, and locks output options for a -t or -i launch. Browse handlers fill the
 * path boxes and keep folders in settings; choosing a GALDAVIA file opens it read-only and lists
 * its weather years. Picking a year stores it in wy and copies its location into the latitude,
 * longitude and time zone boxes. btnImport_Click validates the inputs in a fixed order, builds a
 * clsProjectManager, calls modMain.ImportINPtoTas, then exits the process or closes the form,
 * depending on App.
 */
using DOE_INP_Converter.Classes;
using DOE_INP_Converter.Controls;
using Microsoft.Win32;
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using GALDAVIA;
using static DOE_INP_Converter.modMain;
using static DOE_INP_Converter.modMisc;
namespace DOE_INP_Converter
{
	public partial class MainForm : Form
	{
        #region  Members
        /// <summary>
        /// Set only when a weather year is chosen from the open GALDAVIA document; passed to the project
        /// manager at import.
        /// </summary>
        private WeatherYear wy { get; set; }
		/// <summary>
		/// When null, Cancel and a finished import end the whole process; when set, it receives the
		/// .t3d path before import, and the form only closes.
		/// </summary>
		public DOEApp App { get; set; }
		/// <summary>
		/// Opened read-only in btnGALDAVIA_Click and released through ClearCOMObject at the start
		/// of the next browse; comboWeatherYear_SelectedIndexChanged reads its weatherRoot, so a
		/// year can only be resolved after a file has been opened.
		/// </summary>
		public Document myGALDAVIADoc = null;
		/// <summary>
		/// Mirrors rbGALDAVIA and is forced true once a GALDAVIA file is picked; together with
		/// useEPWYear it picks which location checks btnImport_Click runs, and the manual latitude,
		/// longitude and time zone checks apply only when both are false.
		/// </summary>
		public bool useGALDAVIAYear;
		public bool useEPWYear;
		public string latString = "";
		public string lonString = "";
		public string tzoString = "";
		/// <summary>
		/// Last accepted AHT text, set to "10" in the constructor; tbAHT_TextChanged puts it back
		/// whenever the box holds text that is not numeric.
		/// </summary>
		public string addhtString = "";
		public int wkey = 0;
		/// <summary>
		/// Set from the constructor argument or from the command line; both flags only lock
		/// checkboxes in the constructor.
		/// </summary>
		public bool RunFromTas3D;
        public bool RunFromTBD;
		#endregion
	
		#region Construction and initialization
		/// <summary>
		/// InitializeComponent must run first so that ucMain1 exists before any of its members are
		/// touched below.
		/// </summary>
		public MainForm(bool LaunchFromTas3D)
		{
			InitializeComponent();

            modMisc.SetLanguage();

			modMain.RunningAsReference = false;

			// Publishes this form and a new ProgressForm through modMain statics; btnImport_Click
			// shows theProgForm before import.
			modMain.theMainForm = this;
			modMain.theProgForm = new ProgressForm();

			RunFromTas3D = LaunchFromTas3D;

            // GetCommandLineArgs puts the executable path at index 0, so a count of 2 means
            // exactly one user argument. For example, "app.exe -t" yields two elements, and
            // args[1] is "-t".
            var args = Environment.GetCommandLineArgs();
            //A launch with -t as the only argument is treated as a Tas3D launch
            if (Environment.GetCommandLineArgs().Count() == 2 && args[1] == "-t")
            {
                RunFromTas3D = true;
            }

            // Only one argument is accepted, so -t and -i can't both come from the command line.
            // The constructor flag can still combine with -i, and then both lock methods run, with
            // the TBD lock last.
            if (Environment.GetCommandLineArgs().Count() == 2 && args[1] == "-i")
            {
                this.RunFromTBD = true;
            }
			// Back-reference and flag are set before the control's own InitializeComponent is
			// called explicitly here.
			ucMain1.PMF = this;
			ucMain1.doEvents = true;
            ucMain1.InitializeComponent();
			
			// radiobutton is initially checked
			ucMain1.rbGALDAVIA.IsChecked = true;

			// Restores saved folders. btnGALDAVIA_Click saves only the folder, so this box
			// normally starts with a folder rather than a .galdavia file.
			ucMain1.tbGALDAVIA.Text = DOE_INP_Converter.Properties.Settings.Default.GALDAVIAFolderPath;
            ucMain1.tbDOELibraries.Text = DOE_INP_Converter.Properties.Settings.Default.DOELibraryFolderPath;

			// The AHT box and its labels stay hidden until checkThermalBridging is checked.
			ucMain1.tbAHT.Visibility = System.Windows.Visibility.Hidden;
			ucMain1.lblPC.Visibility = System.Windows.Visibility.Hidden;
			ucMain1.lblAHT.Visibility = System.Windows.Visibility.Hidden;

			// All captions come from the localized resource strings, after SetLanguage has run
			// above.
			this.Text = DOE_INP_Converter.Properties.Strings.LBL_INPConversionWizard;
			
			ucMain1.checkThermalBridging.Content = DOE_INP_Converter.Properties.Strings.LBL_AccountForThermalBridging;
			ucMain1.checkInconsistentRoofsFloors.Content = DOE_INP_Converter.Properties.Strings.LBL_AttemptAutofit;
			ucMain1.checkBREDF.Content = DOE_INP_Converter.Properties.Strings.LBL_CalcBREDF;
			ucMain1.btnCancel.Content = DOE_INP_Converter.Properties.Strings.LBL_Cancel;
			ucMain1.btnImport.Content = DOE_INP_Converter.Properties.Strings.LBL_Import;
			ucMain1.rbLatLongTZ.Content = DOE_INP_Converter.Properties.Strings.LBL_EnterBldgLocationManually;
			ucMain1.rbGALDAVIA.Content = DOE_INP_Converter.Properties.Strings.LBL_SelectTasWeatherFile;
			ucMain1.lblSelectSourceFile.Content = DOE_INP_Converter.Properties.Strings.LBL_SelectSourceFileINP;
			ucMain1.lblNewTBDName.Content = DOE_INP_Converter.Properties.Strings.LBL_SpecifyNameForNewTasFile;
			ucMain1.lblDestinationFolder.Content = DOE_INP_Converter.Properties.Strings.LBL_SelectDestinationFolder;
			ucMain1.lblDOELibraries.Content = DOE_INP_Converter.Properties.Strings.LBL_FolderContainingDOELibraries;
			ucMain1.lblGALDAVIA.Content = DOE_INP_Converter.Properties.Strings.LBL_SourceWeatherDatabase;
			ucMain1.lblNoDatabase.Content = DOE_INP_Converter.Properties.Strings.LBL_NoDatabaseSelected;
			ucMain1.lblLatitude.Content = DOE_INP_Converter.Properties.Strings.LBL_Latitude;
			ucMain1.lblDegN.Content = DOE_INP_Converter.Properties.Strings.LBL_DegN;
			ucMain1.lblLongitude.Content = DOE_INP_Converter.Properties.Strings.LBL_Longitude;
			ucMain1.lblDegE.Content = DOE_INP_Converter.Properties.Strings.LBL_DegE;
			ucMain1.lblTimeZone.Content = DOE_INP_Converter.Properties.Strings.LBL_TimeZone;
			ucMain1.lblHrsGMT.Content = DOE_INP_Converter.Properties.Strings.LBL_HoursAheadOfGMT;
			ucMain1.lblAHT.Content = DOE_INP_Converter.Properties.Strings.LBL_AdditionalHeatTransfer;
			ucMain1.lblOpenTBD.Content = DOE_INP_Converter.Properties.Strings.LBL_OpenTBDAfterImport;
			ucMain1.checkImportT3D.Content = DOE_INP_Converter.Properties.Strings.LBL_CreateTas3D;
			ucMain1.checkImportTBD.Content = DOE_INP_Converter.Properties.Strings.LBL_CreateTBD;


			addhtString = "10";
            // The default latitude and longitude are only replaced for comma-decimal cultures so
            // they can be parsed at import.
            if (CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator == ",")
            {
                // The currency decimal separator decides whether the comma form of the default
                // location is written. It must match the culture that float.TryParse uses at
                // import, or validation would reject the default values.
                ucMain1.tbLatitude.Text = "51,48";
                ucMain1.tbLongitude.Text = "-0,45";
            }
            // Autofit of inconsistent roofs and floors is on by default.
            ucMain1.checkInconsistentRoofsFloors.IsChecked = true;
			// Called with null arguments only to sync enabled states. With GALDAVIA checked, the
			// weather year combo starts enabled only if a saved GALDAVIA path was restored, and
			// the manual location fields start disabled.
			rbGALDAVIA_CheckedChanged(null, null);
			rbLatLongTZ_CheckedChanged(null, null);
            // The default output is a TBD only; a launch lock below may override this.
            this.ucMain1.checkImportT3D.IsChecked = false;
            this.ucMain1.checkImportTBD.IsChecked = true;

            //Add tooltips
            AddTooltips();

			//Tas3D launch
            if (this.RunFromTas3D == true)
			{
                // Runs before the TBD lock. If both flags are set, the TBD lock runs last, and its
                // checkbox states win: TBD checked, .t3d unchecked, both disabled.
                DisableControlsForTas3DLaunch();
			}

            //TBD launch
            if (this.RunFromTBD == true)
            {
                DisableControlsForTBDLaunch();
            }
        }
		

		/// <summary>
		/// A -i launch forces the TBD output with auto-open and disables all three checkboxes, so
		/// the user can't change them.
		/// </summary>
		private void DisableControlsForTBDLaunch()
		{
            //Must always auto-open
            this.ucMain1.checkAutoOpen.IsChecked = true;
            this.ucMain1.checkAutoOpen.IsEnabled = false;
            //Must be a TBD, not a T3D
            this.ucMain1.checkImportT3D.IsChecked = false;
            this.ucMain1.checkImportT3D.IsEnabled = false;
            this.ucMain1.checkImportTBD.IsChecked = true;
            this.ucMain1.checkImportTBD.IsEnabled = false;
        }

        /// <summary>
        /// Forces .t3d output and auto-open; unlike the TBD lock, the TBD checkbox is unchecked but
        /// not disabled here.
        /// </summary>
        private void DisableControlsForTas3DLaunch()
		{
            //Must output a Tas3D, not a TBD
            this.ucMain1.checkImportT3D.IsChecked = true;
            this.ucMain1.checkImportT3D.IsEnabled = false;
            this.ucMain1.checkImportTBD.IsChecked = false;
            //It must open for Tas3D - no option
            this.ucMain1.checkAutoOpen.IsChecked = true;
            this.ucMain1.checkAutoOpen.IsEnabled = false;
			this.ucMain1.lblOpenTBD.IsEnabled = false;
		}
		#endregion

        #region Tooltips
        /// <summary>
        /// Attaches a localized tooltip to each browse button, action button, option and key label
        /// of the hosted control.
        /// </summary>
        private void AddTooltips()
        {
            AddTooltip(this.ucMain1.btnSelectSourceFile, Properties.Strings.STR_TOOLTIP_LocateSource);
            AddTooltip(this.ucMain1.btnDestinationFolder, Properties.Strings.STR_TOOLTIP_LocateDestination);
            AddTooltip(this.ucMain1.btnDOELibraries, Properties.Strings.STR_TOOLTIP_LocateDOEFolder);
            AddTooltip(this.ucMain1.btnGALDAVIA, Properties.Strings.STR_TOOLTIP_LocateGALDAVIA);
            AddTooltip(this.ucMain1.btnCancel, Properties.Strings.STR_TOOLTIP_ExitProgram);
            AddTooltip(this.ucMain1.btnImport, Properties.Strings.STR_TOOLTIP_RunProgram);
            AddTooltip(this.ucMain1.rbGALDAVIA, Properties.Strings.STR_TOOLTIP_UseGALDAVIA);
            AddTooltip(this.ucMain1.rbLatLongTZ, Properties.Strings.STR_TOOLTIP_SpecifyManually1 + "\n" + Properties.Strings.STR_TOOLTIP_SpecifyManually2);
            AddTooltip(this.ucMain1.checkInconsistentRoofsFloors, Properties.Strings.STR_TOOLTIP_InconsistentRoofsFloors);
            AddTooltip(this.ucMain1.checkBREDF, Properties.Strings.STR_TOOLTIP_BREDF);
            AddTooltip(this.ucMain1.checkThermalBridging, Properties.Strings.STR_TOOLTIP_AddAHT);
            AddTooltip(this.ucMain1.lblDestinationFolder, Properties.Strings.STR_TOOLTIP_NewFileFolder);
            AddTooltip(this.ucMain1.lblAHT, Properties.Strings.STR_TOOLTIP_AHTValue);
            AddTooltip(this.ucMain1.lblNewTBDName, Properties.Strings.STR_TOOLTIP_NewFileName);
            AddTooltip(this.ucMain1.checkAutoOpen, Properties.Strings.STR_TOOLTIP_OpenTBDAfterImport);
        }

        /// <summary>
        /// Creates a fresh WPF ToolTip for each call and assigns it, replacing any tooltip the
        /// control already had.
        /// </summary>
        static void AddTooltip(System.Windows.Controls.Control ctrl, string caption)
        {
            System.Windows.Controls.ToolTip toolTip = new System.Windows.Controls.ToolTip();
            toolTip.Content = caption;
            ctrl.ToolTip = toolTip;
        }
        #endregion

        /// <summary>
        /// Lets other code set the status label under the GALDAVIA path.
        /// </summary>
        public void SetLBNoDatabase(string myString)
		{
			this.ucMain1.lblNoDatabase.Content = myString;
		}

        #region Browse
		/// <summary>
		/// Opens the INP picker in the folder of the current source path, or in the application
		/// startup folder when the box is empty.
		/// </summary>
		public void btnSelectSourceFile_Click(System.Object sender, System.EventArgs e)
		{
            string startFolder;

            if (string.IsNullOrEmpty(ucMain1.tbSelectSourceFile.Text))
			{
				startFolder = Application.StartupPath;
			}
			else
			{
                startFolder = modMisc.FolderPathFromPath(ucMain1.tbSelectSourceFile.Text);
			}

            this.dialogGetINPPath.Filter = modMisc.FmtStr(Properties.Strings.FMT_INPFilter, "(*.INP, *.IN)|*.INP;*.IN");
            // Clearing FileName first makes an empty FileName the cancel signal, because
            // cancelling OpenFileDialog leaves the previous name in place and the ShowDialog
            // result is not checked.
            this.dialogGetINPPath.FileName = "";
            this.dialogGetINPPath.InitialDirectory = startFolder;
            this.dialogGetINPPath.ShowDialog();

            if (!string.IsNullOrEmpty(this.dialogGetINPPath.FileName))
			{
                ucMain1.tbSelectSourceFile.Text = this.dialogGetINPPath.FileName;
				// The new file name and the destination folder are filled from the source path
				// only when empty, so values the user typed are kept.
				if (string.IsNullOrEmpty(ucMain1.tbNewTBDName.Text))
				{
					ucMain1.tbNewTBDName.Text = modMisc.PathToFileNameNoExtension(ucMain1.tbSelectSourceFile.Text);
				}
				if (string.IsNullOrEmpty(ucMain1.tbDestinationFolder.Text))
				{
					ucMain1.tbDestinationFolder.Text = modMisc.FolderPathFromPath(ucMain1.tbSelectSourceFile.Text);
				}
			}
		}

        public void btnDestinationFolder_Click(System.Object sender, System.EventArgs e)
		{
            // SelectedPath is not cleared, so cancelling after an earlier pick writes the same
            // folder again; unlike the library folder, it is not kept in settings.
            this.dialogGetDestinationFolder.ShowDialog();
            if (!string.IsNullOrEmpty(this.dialogGetDestinationFolder.SelectedPath))
			{
                ucMain1.tbDestinationFolder.Text = this.dialogGetDestinationFolder.SelectedPath;
			}
		}

        public void btnDOELibraries_Click(System.Object sender, System.EventArgs e)
		{
            this.dialogGetLibraryFolder.ShowDialog();

            if (!string.IsNullOrEmpty(this.dialogGetLibraryFolder.SelectedPath))
			{
                ucMain1.tbDOELibraries.Text = this.dialogGetLibraryFolder.SelectedPath;
                // Changes the setting in memory only; it is written to disk by
                // Settings.Default.Save() in btnImport_Click, after validation passes.
                DOE_INP_Converter.Properties.Settings.Default.DOELibraryFolderPath = ucMain1.tbDOELibraries.Text;
			}
        }
        #endregion

        /// <summary>
        /// Shows and enables the AHT input with its labels only while thermal bridging is checked;
        /// btnImport_Click reads tbAHT only in that state.
        /// </summary>
        public void checkThermalBridging_CheckedChanged(System.Object sender, System.EventArgs e)
		{
			if (ucMain1.checkThermalBridging.IsChecked == true)
			{
				ucMain1.lblPC.Visibility = System.Windows.Visibility.Visible;
				ucMain1.lblAHT.Visibility = System.Windows.Visibility.Visible;
				ucMain1.tbAHT.Visibility = System.Windows.Visibility.Visible;
				ucMain1.tbAHT.IsEnabled = true;
            }
			else
			{
				ucMain1.lblPC.Visibility = System.Windows.Visibility.Hidden;
				ucMain1.lblAHT.Visibility = System.Windows.Visibility.Hidden;
				ucMain1.tbAHT.Visibility = System.Windows.Visibility.Hidden;
				ucMain1.tbAHT.IsEnabled = false;
			}
		}

        /// <summary>
        /// Accepted text is trimmed and stored in addhtString; rejected text is replaced by the
        /// last accepted value. If the box holds "15" and a letter is typed, giving "15x", it
        /// reverts to "15" as long as IsNumeric rejects "15x".
        /// </summary>
        public void tbAHT_TextChanged(System.Object sender, System.EventArgs e)
		{
			if (modMisc.IsNumeric(ucMain1.tbAHT.Text))
			{
				addhtString = ucMain1.tbAHT.Text.Trim();
				ucMain1.tbAHT.Text = addhtString;
			}
			else
			{
				ucMain1.tbAHT.Text = addhtString;
			}
		}

        /// <summary>
        /// Enables the GALDAVIA controls to match the radio button and updates useGALDAVIAYear; it
        /// can be called with null arguments.
        /// </summary>
        public void rbGALDAVIA_CheckedChanged(System.Object sender, System.EventArgs e)
		{
            ucMain1.lblGALDAVIA.IsEnabled = ucMain1.rbGALDAVIA.IsChecked == true;
            ucMain1.lblNoDatabase.IsEnabled = ucMain1.rbGALDAVIA.IsChecked == true;
            ucMain1.tbGALDAVIA.IsEnabled = ucMain1.rbGALDAVIA.IsChecked == true;
            ucMain1.btnGALDAVIA.IsEnabled = ucMain1.rbGALDAVIA.IsChecked == true;
            useGALDAVIAYear = ucMain1.rbGALDAVIA.IsChecked == true;
            // The weather year combo is usable only once a GALDAVIA path is present.
            ucMain1.comboWeatherYear.IsEnabled = ucMain1.rbGALDAVIA.IsChecked == true && !string.IsNullOrEmpty(ucMain1.tbGALDAVIA.Text);
        }

        /// <summary>
        /// Keeps useEPWYear and the EPW box and button in step with rbEPW.
        /// </summary>
        public void rbEPW_CheckedChanged(System.Object sender, System.EventArgs e)
		{
            useEPWYear = ucMain1.rbEPW.IsChecked == true;
            ucMain1.tbEPW.IsEnabled = useEPWYear;
            ucMain1.btnEPW.IsEnabled = useEPWYear;
        }

        /// <summary>
        /// Releases the previous document and clears the year list before the dialog opens, so a
        /// cancelled browse leaves no document and an empty list.
        /// </summary>
        public void btnGALDAVIA_Click(System.Object sender, System.EventArgs e)
		{
			EDSL.Controls.FileAccess.ClearCOMObject(myGALDAVIADoc);
            ucMain1.comboWeatherYear.Items.Clear();
            string startFolder;
            //If blank
            if (string.IsNullOrEmpty(ucMain1.tbGALDAVIA.Text))
			{
				startFolder = Application.StartupPath;
			}
            else if (ucMain1.tbGALDAVIA.Text.ToLowerInvariant().EndsWith(".galdavia"))
			{
                //If the textbox contains a file
                startFolder = modMisc.FolderPathFromPath(ucMain1.tbGALDAVIA.Text);
			}
			else
			{
                //If the text box only contains the path
                startFolder = ucMain1.tbGALDAVIA.Text;
			}

            this.dialogGetGALDAVIAPath.Filter = modMisc.FmtStr(Properties.Strings.FMT_GALDAVIAFilter, "(*.GALDAVIA)|*.GALDAVIA");
            // Reset so that an empty FileName after the dialog means it was cancelled.
            this.dialogGetGALDAVIAPath.FileName = "";
            this.dialogGetGALDAVIAPath.InitialDirectory = startFolder;
            this.dialogGetGALDAVIAPath.ShowDialog();

            if (!string.IsNullOrEmpty(this.dialogGetGALDAVIAPath.FileName))
			{
                ucMain1.tbGALDAVIA.Text = this.dialogGetGALDAVIAPath.FileName;
				useGALDAVIAYear = true;
                ucMain1.comboWeatherYear.Items.Clear();

                var weatherYears = new System.Collections.ObjectModel.Collection<WeatherYear>();

                wkey = 0;
                ucMain1.lblNoDatabase.Content = Properties.Strings.LBL_PleaseWaitOpeningDatabase;

				myGALDAVIADoc = null;

                // Creating the COM document is wrapped in the EDSL retry helper, so a failed first
                // attempt is tried again before openReadOnly runs.
                EDSL.Controls.Retry.RetryAction(() =>
                {
                    myGALDAVIADoc = new DocumentClass();
                }, 5, 100);

                myGALDAVIADoc.openReadOnly(ucMain1.tbGALDAVIA.Text);
                ucMain1.lblNoDatabase.Content = Properties.Strings.LBL_PleaseWaitAccessingWeatherData;

                // Years are listed by name only; comboWeatherYear_SelectedIndexChanged later looks
                // the year up again by that name in the same document.
                modWeather.GetAllWeatherYears(myGALDAVIADoc.weatherRoot, ref weatherYears);

                foreach (var _wy in weatherYears)
				{
                    ucMain1.comboWeatherYear.Items.Add(_wy.name);
				}

                ucMain1.comboWeatherYear.IsEnabled = true;

                ucMain1.lblNoDatabase.Content = Properties.Strings.LBL_SelectWeatherYear;

                // Only the folder is saved, so on the next start the box holds a folder and the
                // next browse takes the plain-folder branch above.
                string folderPath = modMisc.FolderPathFromPath(ucMain1.tbGALDAVIA.Text);
                DOE_INP_Converter.Properties.Settings.Default.GALDAVIAFolderPath = folderPath;
			}
			else
			{
                // On cancel the list was already cleared above, and the combo is disabled, while
                // tbGALDAVIA keeps the old path.
                ucMain1.lblNoDatabase.Content = Properties.Strings.LBL_NoDatabaseSelected;
                ucMain1.comboWeatherYear.IsEnabled = false;
			}
        }

        /// <summary>
        /// Enables the manual location labels and boxes to match rbLatLongTZ; when it is checked,
        /// the three string fields take the label captions.
        /// </summary>
        public void rbLatLongTZ_CheckedChanged(System.Object sender, System.EventArgs e)
		{
            ucMain1.lblLatitude.IsEnabled = ucMain1.rbLatLongTZ.IsChecked == true;
            ucMain1.lblLongitude.IsEnabled = ucMain1.rbLatLongTZ.IsChecked == true;
            ucMain1.lblTimeZone.IsEnabled = ucMain1.rbLatLongTZ.IsChecked == true;
            ucMain1.lblDegN.IsEnabled = ucMain1.rbLatLongTZ.IsChecked == true;
            ucMain1.lblDegE.IsEnabled = ucMain1.rbLatLongTZ.IsChecked == true;
            ucMain1.lblHrsGMT.IsEnabled = ucMain1.rbLatLongTZ.IsChecked == true;

            ucMain1.tbLatitude.IsEnabled = ucMain1.rbLatLongTZ.IsChecked == true;
            ucMain1.tbLongitude.IsEnabled = ucMain1.rbLatLongTZ.IsChecked == true;
            ucMain1.tbTimeZone.IsEnabled = ucMain1.rbLatLongTZ.IsChecked == true;

            if (ucMain1.rbLatLongTZ.IsChecked == true)
			{
                latString = ucMain1.lblLatitude.Content.ToString();
                lonString = ucMain1.lblLongitude.Content.ToString();
                tzoString = ucMain1.lblTimeZone.Content.ToString();
			}
		}

		/// <summary>
		/// The code -1 marks a cancelled run when there is no App; with an App, only the form
		/// closes.
		/// </summary>
		public void btnCancel_Click(System.Object sender, System.EventArgs e)
		{
			if (App == null)
			{
				Environment.Exit(-1);
			}
			else
			{
				Close();
			}
		}

        /// <summary>
        /// Each check shows a message and returns before anything is changed; the progress form,
        /// the settings save and the import happen only after every check passes.
        /// </summary>
        public void btnImport_Click(System.Object sender, System.EventArgs e)
		{
            //Specify defaults
            bool doTBD = Convert.ToBoolean(this.ucMain1.checkImportTBD.IsChecked);
            // The EPW choice and path are read before validation; they go unchanged to
            // ImportINPtoTas.
            bool hasEPWFile = this.useEPWYear;
            string epwFilePath = this.ucMain1.tbEPW.Text;


            //Start validation
            if (string.IsNullOrEmpty(ucMain1.tbSelectSourceFile.Text))
			{
                modMisc.MsgBox(Properties.Strings.STR_NoSourceINPSpecified, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                return;
            }

            if (string.IsNullOrEmpty(this.ucMain1.tbNewTBDName.Text))
			{
                modMisc.MsgBox(Properties.Strings.STR_NameNotSpecifiedNewTBD, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                return;
            }

            //Specify target paths
            if (string.IsNullOrEmpty(ucMain1.tbDestinationFolder.Text))
			{
                modMisc.MsgBox(Properties.Strings.STR_DestinationFolderNotSpecified, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                return;
            }

            string sourcePath = ucMain1.tbSelectSourceFile.Text;

            string galdaviaPath = ucMain1.tbGALDAVIA.Text;

            string tbdFileName = this.ucMain1.tbNewTBDName.Text;
			// Adds the extension when it is missing, checked case-insensitively: "house" becomes
			// "house.tbd", and "House.TBD" is kept as it is.
			if (!tbdFileName.ToLowerInvariant().EndsWith(".tbd"))
			{
                tbdFileName += ".tbd";
			}
            string tbdDestPath = Path.Combine(this.ucMain1.tbDestinationFolder.Text, tbdFileName);

            // The source must end in .inp or .in in any letter case; other files are rejected even
            // if they exist.
            if (! (sourcePath.ToLowerInvariant().EndsWith(".inp") || sourcePath.ToLowerInvariant().EndsWith(".in")))
			{
                modMisc.MsgBox(Properties.Strings.STR_INPFileMustBeSpecifiedAsSource, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                return;
            }

            // Refuses to overwrite an existing TBD in the destination folder.
            if (File.Exists(tbdDestPath))
			{
                modMisc.MsgBox(modMisc.FmtStr(Properties.Strings.FMT_FileCalledXAlreadyExistsDestinationFolder, tbdFileName), MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                return;
            }

            if (!Directory.Exists(this.ucMain1.tbDestinationFolder.Text))
			{
                modMisc.MsgBox(Properties.Strings.STR_DestinationFolderDoesNotExist, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                return;
            }

            // Every weather and location check requires doTBD, so a .t3d-only import skips all of
            // them.
            if (doTBD && useGALDAVIAYear && !File.Exists(galdaviaPath))
			{
                modMisc.MsgBox(Properties.Strings.STR_SpecifiedGALDAVIAFileDoesNotExist, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                return;
            }

            if (doTBD && useEPWYear && !File.Exists(this.ucMain1.tbEPW.Text))
			{
                modMisc.MsgBox(Properties.Strings.STR_SpecifiedEPWFileDoesNotExist, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                return;
            }

            //If using GALDAVIA, there must be weather year selected
            if (doTBD && useGALDAVIAYear && (ucMain1.comboWeatherYear.SelectedItem == null || string.IsNullOrEmpty(ucMain1.comboWeatherYear.SelectedItem.ToString())))
			{
                modMisc.MsgBox(Properties.Strings.STR_WeatherYearHasNotBeenSpecified, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                return;
            }

            //If using manual location it must have all fields filled and within limits
            if (doTBD == true && useGALDAVIAYear == false && useEPWYear == false && string.IsNullOrEmpty(ucMain1.tbLatitude.Text))
			{
                modMisc.MsgBox(Properties.Strings.STR_LatitudeHasNotBeenSpecified, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                return;
            }

            if (doTBD == true && useGALDAVIAYear == false && useEPWYear == false && string.IsNullOrEmpty(ucMain1.tbLongitude.Text))
			{
                modMisc.MsgBox(Properties.Strings.STR_LongitudeHasNotBeenSpecified, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                return;
            }

            if (doTBD == true && useGALDAVIAYear == false && useEPWYear == false && string.IsNullOrEmpty(ucMain1.tbTimeZone.Text))
			{
                modMisc.MsgBox(Properties.Strings.STR_TimeZoneHasNotBeenSpecified, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                return;
            }

            if (doTBD == true && useGALDAVIAYear == false && useEPWYear == false)
			{
				// Parsing uses the current culture, so "51,48" is accepted only where comma is the
				// decimal separator; unparsable text is reported as outside the limits.
				if (!float.TryParse(ucMain1.tbLatitude.Text, out float latValue) || latValue > 90 || latValue < -90)
				{
                    modMisc.MsgBox(Properties.Strings.STR_LatitudeMustBeWithinLimits, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                    return;
                }
			}

            if (doTBD == true && useGALDAVIAYear == false && useEPWYear == false)
			{
				// Longitude is accepted between -360 and 360; for example -0.45 passes, while 400
				// fails.
				if (!float.TryParse(ucMain1.tbLongitude.Text, out float lonValue) || lonValue > 360 || lonValue < -360)
				{
                    modMisc.MsgBox(Properties.Strings.STR_LongitudeMustBeWithinLimits, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                    return;
                }
			}

            if (doTBD == true && useGALDAVIAYear == false && useEPWYear == false)
			{
				// Time zone must lie between -12 and 14 hours ahead of GMT; text that does not
				// parse also fails.
				if (!float.TryParse(ucMain1.tbTimeZone.Text, out float tzoValue) || tzoValue > 14 || tzoValue < -12)
				{
                    modMisc.MsgBox(Properties.Strings.STR_TimeZoneMustBeWithinLimits, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                    return;
                }
			}

            if (doTBD == true)
			{
				// Checked only when thermal bridging is on; a value below -100, such as -150, is
				// rejected.
				if (ucMain1.checkThermalBridging.IsChecked == true && Convert.ToSingle(ucMain1.tbAHT.Text) < -100)
				{
                    modMisc.MsgBox(Properties.Strings.STR_IllegalValueSpecifiedForAHT, MessageBoxIcon.Asterisk, Properties.Strings.LBL_CannotContinue);
                    return;
                }
            }

            // These three fields are read even when a GALDAVIA or EPW source is used; in the GALDAVIA case
            // they hold the location copied from the chosen weather year.
            string[] myString = new string[3];
            // The three boxes are always sent. For a GALDAVIA source they hold the location copied
            // from the chosen weather year.
            myString[0] = ucMain1.tbLatitude.Text;
            myString[1] = ucMain1.tbLongitude.Text;
            myString[2] = ucMain1.tbTimeZone.Text;
            // When thermal bridging is off, zero is sent and the AHT box is not read.
            float addht = ucMain1.checkThermalBridging.IsChecked == true ? Convert.ToSingle(ucMain1.tbAHT.Text) : 0f;

			// The wizard is disabled while the import runs, so it can't be changed or started
			// again.
			if (theProgForm != null) 
			{
				theProgForm.Show();
			}
			modMisc.ProgShowProgBar(false);
			this.Enabled = false;
            // Saves the library and GALDAVIA folders changed in memory by the browse handlers.
            DOE_INP_Converter.Properties.Settings.Default.Save();

            bool inconsRoofsFloars = Convert.ToBoolean(this.ucMain1.checkInconsistentRoofsFloors.IsChecked);
            bool bredf = Convert.ToBoolean(this.ucMain1.checkBREDF.IsChecked);
            bool launchApp = Convert.ToBoolean(this.ucMain1.checkAutoOpen.IsChecked);

            //Specify the path for the project manager - how the output for Tas3D is to be 
            //derived from the source INP
            var projectManager = new clsProjectManager(wy)
            {
                DoTas3D = Convert.ToBoolean(this.ucMain1.checkImportT3D.IsChecked),
                DoTBD = doTBD,
			};
            // The .t3d path is built from the TBD path: D:\out\house.tbd gives D:\out\house.t3d.
            var tas3DDir = Path.GetDirectoryName(tbdDestPath);
            var tas3DFileName = Path.GetFileNameWithoutExtension(tbdDestPath) + ".t3d";
            string tas3dPath = Path.Combine(tas3DDir, tas3DFileName);
            projectManager.PathINP = sourcePath;
            projectManager.PathTas3D = tas3dPath;
            projectManager.PathTBD = tbdDestPath;

			// The host application gets the .t3d path before the import starts.
			if (App != null) 
			{
                App.Set3DPath(tas3dPath);
            }

            // Runs the import with the project manager, library folder, weather choice, location
            // strings, AHT value, the option flags and the EPW settings.
            modMain.ImportINPtoTas(projectManager, ucMain1.tbDOELibraries.Text, useGALDAVIAYear, myString, addht, inconsRoofsFloars, bredf, false, false, launchApp, hasEPWFile, epwFilePath);

            // Exit code 0 marks a finished standalone run, as opposed to -1 for cancel.
            if (App == null) 
			{
				System.Environment.Exit(0);
			}
			else 
			{
				Close();
			}
		}

        /// <summary>
        /// Ignores an empty or cleared selection, which happens when the list is cleared during a
        /// browse.
        /// </summary>
        public void comboWeatherYear_SelectedIndexChanged(System.Object sender, System.EventArgs e)
		{
            if (ucMain1.comboWeatherYear.SelectedItem is null)
			{
				return;
			}

            if (string.IsNullOrEmpty(ucMain1.comboWeatherYear.SelectedItem.ToString()))
			{
                return;
            }

            // Looks the year up by its displayed name in the open document; a null result ends the
            // program through ErrorAndExit with code "1001".
            wy = modWeather.FindWeatherYearFromName(this.myGALDAVIADoc.weatherRoot, ucMain1.comboWeatherYear.SelectedItem.ToString());

			if (wy is null)
			{
				modMisc.ErrorAndExit(null, Properties.Strings.STR_FailedToLocateWeatherYear, "1001");
			}

            // The chosen year's location overwrites the manual boxes, and btnImport_Click sends
            // these boxes to the import.
            ucMain1.tbLatitude.Text = Convert.ToString(wy.latitude);
            ucMain1.tbLongitude.Text = Convert.ToString(wy.longitude);
            ucMain1.tbTimeZone.Text = Convert.ToString(wy.timeZone);
		}

        /// <summary>
        /// Ensures at least one output stays selected: unchecking .t3d while TBD is unchecked
        /// checks TBD again.
        /// </summary>
        public void checkImportT3D_CheckedChanged(System.Object sender, System.EventArgs e)
		{
            if (ucMain1.checkImportT3D.IsChecked == false && ucMain1.checkImportTBD.IsChecked == false)
			{
                ucMain1.checkImportTBD.IsChecked = true;
			}
		}

        /// <summary>
        /// Same rule in reverse; afterwards the TBD-only options follow the TBD checkbox.
        /// </summary>
        public void checkImportTBD_CheckedChanged(System.Object sender, System.EventArgs e)
		{
            if (ucMain1.checkImportT3D.IsChecked == false && ucMain1.checkImportTBD.IsChecked == false)
			{
                ucMain1.checkImportT3D.IsChecked = true;
			}
            ToggleEnabledTBDControls(ucMain1.checkImportTBD.IsChecked == true);
		}

        /// <summary>
        /// Enables or disables every control that matters only for TBD output.
        /// </summary>
        private void ToggleEnabledTBDControls(bool en)
		{
            ucMain1.checkBREDF.IsEnabled = en;
            ucMain1.checkThermalBridging.IsEnabled = en;
            ucMain1.rbGALDAVIA.IsEnabled = en;
            ucMain1.tbGALDAVIA.IsEnabled = en;
            ucMain1.btnGALDAVIA.IsEnabled = en;
            ucMain1.lblGALDAVIA.IsEnabled = en;
            ucMain1.lblNoDatabase.IsEnabled = en;
            ucMain1.comboWeatherYear.IsEnabled = en;
            ucMain1.rbLatLongTZ.IsEnabled = en;
            ucMain1.tbLatitude.IsEnabled = en;
            ucMain1.tbLongitude.IsEnabled = en;
            ucMain1.tbTimeZone.IsEnabled = en;
            ucMain1.lblLatitude.IsEnabled = en;
            ucMain1.lblLongitude.IsEnabled = en;
            ucMain1.lblTimeZone.IsEnabled = en;
            ucMain1.lblDegE.IsEnabled = en;
            ucMain1.lblDegN.IsEnabled = en;
            ucMain1.lblHrsGMT.IsEnabled = en;
            ucMain1.tbEPW.IsEnabled = en;
            ucMain1.rbEPW.IsEnabled = en;
            ucMain1.btnEPW.IsEnabled = en;

            // The blanket enable above ignores the radio buttons, so the three handlers run again
            // to re-disable the fields of unselected sources; for example, the year combo is
            // disabled again when the GALDAVIA path is empty.
            if (en)
			{
				this.rbLatLongTZ_CheckedChanged(null, null);
				this.rbGALDAVIA_CheckedChanged(null, null);
				this.rbEPW_CheckedChanged(null, null);
			}
		}

        /// <summary>
        /// Start folder follows the same three-way rule as the GALDAVIA browse, using the .epw
        /// extension.
        /// </summary>
        public void btnEPW_Click(System.Object sender, System.EventArgs e)
		{
            string startFolder;
            //If blank
            if (string.IsNullOrEmpty(ucMain1.tbEPW.Text))
			{
				startFolder = Application.StartupPath;
			}
            else if (ucMain1.tbEPW.Text.ToLowerInvariant().EndsWith(".epw"))
			{
                //If the textbox contains a file
                startFolder = modMisc.FolderPathFromPath(ucMain1.tbEPW.Text);
			}
			else
			{
                //If the text box only contains the path
                startFolder = ucMain1.tbEPW.Text;
			}

            // The GALDAVIA file dialog is reused for EPW selection with its filter swapped.
            this.dialogGetGALDAVIAPath.Filter = modMisc.FmtStr(Properties.Strings.FMT_EPWFilter, "(*.EPW)|*.EPW");
            // Reset so that a cancelled dialog leaves the EPW box unchanged.
            this.dialogGetGALDAVIAPath.FileName = "";
            this.dialogGetGALDAVIAPath.InitialDirectory = startFolder;
            this.dialogGetGALDAVIAPath.ShowDialog();

            if (!string.IsNullOrEmpty(this.dialogGetGALDAVIAPath.FileName))
			{
                ucMain1.tbEPW.Text = this.dialogGetGALDAVIAPath.FileName;
			}
		}
	}
}
