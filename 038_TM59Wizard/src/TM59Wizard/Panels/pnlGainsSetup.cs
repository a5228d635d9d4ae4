using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using TM59Wizard.Data;
using TM59Wizard.Other;
using EDSL.Controls;
using unvell.ReoGrid.Events;
using System.IO;
using TasConv;
using CYDAFEN.ReportGenerator;
using TM59Wizard.Error_Form;

namespace TM59Wizard.Panels
{
    /// <summary>
    /// Panel for setting gain profiles, and matching zones with said profiles.
    /// </summary>
    public partial class pnlGainsSetup : pnlBase
    {
        private DateTime storedTime = DateTime.Now;
        private int currentWorkSheetInt;

        private ZoneData.VentAirFlowUnit _ventUnit;

        private unvell.ReoGrid.ReoGridControl readInControl = new unvell.ReoGrid.ReoGridControl();

        private TasUnit _defaultWindSpeed = new TasUnitClass();
        // Converts a zone's wind speed between the stored m/s and the user's units of the sheet.
        private TasUnit _windSpeed = new TasUnitClass();


        /// <summary>
        /// Parameterless constructor that will instance the panels components.
        /// </summary>
        public pnlGainsSetup()
        {
            InitializeComponent();
            // The default wind speed object supplies both the column header unit and the minimum
            // wind speed allowed per zone.
            _defaultWindSpeed.Init(0.1, 32);
            _windSpeed.Init(0.1, 32);
        }
        
        public override bool Initialise()
        {

            // Set up reogrid UI in code as reogrid designer is not working.
            SetupReogridControlUI();

            // First check if workbook file already exists.
            // Will need initialisation of different items (such a lots combos) if already exists.
            if (File.Exists(MainTBD.ReoGridSavePath))
            {
                // A saved workbook is loaded into a separate control and read into the model
                // before the visible sheets are filled. In this way saved custom profiles and zone
                // settings reach the dictionaries that the sheets are then built from.
                try
                {
                    // To read the reogrid contents into the control.
                    readInControl.Load(MainTBD.ReoGridSavePath, unvell.ReoGrid.IO.FileFormat.Excel2007);

                    // To read the reogrid contents into the TBD and alter it.
                    readDataFromReoGridControl(readInControl);
                }
                catch (Exception error)
                {
                    MessageBox.Show(RM.FmtStr("pnlGainsSetup_CouldNotImportSaveData", error.Message.ToString()), RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

                //The reocontrol no longer needs to be in memory.
                readInControl.Dispose();
                // Set to null after disposal, so a second Initialise would fail on this control if
                // the save file exists.
                readInControl = null;
            }

            //Made to existing profiles onto their reo sheets.
            unvell.ReoGrid.Worksheet workSheet = reoGridControl1.Worksheets[RM.GetString("reoGridControl1_OccupancySheetName")];
            int currentRow = 0;
            // Each profile type goes to its own sheet starting at row 0. Non-custom profiles are
            // made read-only there.
            addProfilesToSheet(ref workSheet, MainTBD.ProfilesDict.Where(x => x.Value.profileTypeField == ProfileType.Occupancy), ref currentRow);

            workSheet = reoGridControl1.Worksheets[RM.GetString("reoGridControl1_EquipmentSheetName")];
            currentRow = 0;
            addProfilesToSheet(ref workSheet, MainTBD.ProfilesDict.Where(x => x.Value.profileTypeField == ProfileType.Equipment), ref currentRow);

            workSheet = reoGridControl1.Worksheets[RM.GetString("reoGridControl1_ThermostatSheetName")];
            currentRow = 0;
            addProfilesToSheet(ref workSheet, MainTBD.ProfilesDict.Where(x => x.Value.profileTypeField == ProfileType.Thermostat), ref currentRow);

            workSheet = reoGridControl1.Worksheets[RM.GetString("reoGridControl1_SchedulesSheetName")];
            currentRow = 0;
            addProfilesToSheet(ref workSheet, MainTBD.ProfilesDict.Where(x => x.Value.profileTypeField == ProfileType.Schedule), ref currentRow);


            // Add data to zones and create dropdowns in appropriate places.

            workSheet = reoGridControl1.Worksheets[RM.GetString("reoGridControl1_ZonesSheetName")];
            currentRow = 0;

            string[] roomTypes =
            {
                RM.GetString("RoomTypeOptions_Studio"),
                RM.GetString("RoomTypeOptions_1BedAptLivingRoomKitchen"),
                RM.GetString("RoomTypeOptions_1BedAptLivingRoom"),
                RM.GetString("RoomTypeOptions_1BedAptKitchen"),
                RM.GetString("RoomTypeOptions_2BedAptLivingRoomKitchen"),
                RM.GetString("RoomTypeOptions_2BedAptLivingRoom"),
                RM.GetString("RoomTypeOptions_2BedAptKitchen"),
                RM.GetString("RoomTypeOptions_3BedAptLivingRoomKitchen"),
                RM.GetString("RoomTypeOptions_3BedAptLivingRoom"),
                RM.GetString("RoomTypeOptions_3BedAptKitchen"),
                RM.GetString("RoomTypeOptions_DoubleBedroom"),
                RM.GetString("RoomTypeOptions_SingleBedroom"),
                RM.GetString("RoomTypeOptions_Other"),
            };

            

            List<string> luminProNames = new List<string>();
            foreach (KeyValuePair<String, Profiles> item in MainTBD.ProfilesDict.Where(x => x.Value.profileTypeField == ProfileType.Schedule))
            {
                luminProNames.Add(item.Value.profileName);
            }

            List<string> thermostatProNames = new List<string>();
            foreach(KeyValuePair<String, Profiles> item in MainTBD.ProfilesDict.Where(x => x.Value.profileTypeField == ProfileType.Thermostat))
            {
                thermostatProNames.Add(item.Value.profileName);
            }

            string[] criteriaOptions = {


                RM.GetString("CriteriaOptions_NaturalVent"),
                RM.GetString("CriteriaOptions_MechVent")

            };


            // One row per zone. The row count is set before filling so that later loops scanning
            // up to the first empty GUID stop at the end.
            workSheet.RowCount = MainTBD.ZoneDataDict.Count;

            

            // Zones are sorted by name with a natural comparer, so "Zone 2" comes before "Zone
            // 10".
            foreach (KeyValuePair<String, ZoneData> zone in MainTBD.ZoneDataDict.OrderBy(x => x.Value.ZoneName, new EDSL.Controls.Tree.NaturalStringComparer()))
            {
                //Initialising zone guid
                workSheet[currentRow, 0] = zone.Key;
                makeCellReadOnly(workSheet.Cells[currentRow, 0]);

                // Initialising zone names
                workSheet[currentRow, 1] = zone.Value.ZoneName;
                makeCellReadOnly(workSheet.Cells[currentRow, 1]);

                // Initialising zone floor area.
                workSheet[currentRow, 2] = Math.Round((double)zone.Value.FloorArea,2).ToString();
                makeCellReadOnly(workSheet.Cells[currentRow, 2]);

                // Initialising room type column
                workSheet[currentRow, 3] = MakeDropdown(roomTypes);
                // The dropdown cell body is assigned first, then the value. Writing only the value
                // would leave the cell without a dropdown.
                workSheet[currentRow, 3] = zone.Value.GetRoomTypeString();

                // Initialising occupancy and equipment profile
                if (zone.Value.OccupancyProfile != null && zone.Value.EquipmentProfile != null)
                {
                    workSheet[currentRow, 4] = zone.Value.OccupancyProfile.profileName;
                    workSheet[currentRow, 5] = zone.Value.EquipmentProfile.profileName;
                }

                //Initialising lighting load and schedule
                workSheet[currentRow, 6] = zone.Value.LightingLoad;
                workSheet[currentRow, 7] = MakeDropdown(luminProNames.ToArray());
                if (zone.Value.LightingSchedule != null) { workSheet[currentRow, 7] = zone.Value.LightingSchedule.profileName; }
                else
                {
                    workSheet[currentRow, 7] = RM.GetString("ProfileName_DefaultLightingSch");
                }

                //Initialising infiltration and ventilation
                workSheet[currentRow, 8] = zone.Value.Infiltration;
                workSheet[currentRow, 9] = zone.Value.Ventilation;

                workSheet[currentRow, 10] = MakeDropdown(luminProNames.ToArray());
                if (zone.Value.VentSchedule != null) { workSheet[currentRow, 10] = zone.Value.VentSchedule.profileName; }
                else
                {
                    // With no ventilation schedule, the first schedule profile is used. First()
                    // throws if there are no schedule profiles at all.
                    workSheet[currentRow, 10] = luminProNames.First();
                }

                //Initialising thermostat names
                workSheet[currentRow, 11] = MakeDropdown(thermostatProNames.ToArray());
                if (zone.Value.HeatingTheromstat != null) { workSheet[currentRow, 11] = zone.Value.HeatingTheromstat.profileName; }
                else
                {
                    workSheet[currentRow, 11] = RM.GetString("ProfileName_NoHeating");
                }

                workSheet[currentRow, 12] = MakeDropdown(thermostatProNames.ToArray());
                if (zone.Value.CoolingThermostat != null) { workSheet[currentRow, 12] = zone.Value.CoolingThermostat.profileName; }
                else
                {
                    workSheet[currentRow, 12] = RM.GetString("ProfileName_NoCooling");
                }

                //Initialising pipework heat loss.
                workSheet[currentRow, 13] = zone.Value.PipeWorkHeatLoss;

                // Initialising Report Criteria
                workSheet[currentRow, 14] = MakeDropdown(criteriaOptions.ToArray());
                if (zone.Value.ReportCriteriaToString != null) { workSheet[currentRow, 14] = zone.Value.ReportCriteriaToString; }
                else
                {
                    workSheet[currentRow, 14] = criteriaOptions.First();
                }

                _windSpeed.SetSIVal(zone.Value.WindSpeed);
                workSheet[currentRow, 15] = _windSpeed.GetDisplayVal();

                currentRow = currentRow + 1;
            }

            // Apply column filtering to the zones sheet.
            workSheet.CreateColumnFilter(0, 12, 0, unvell.ReoGrid.Data.AutoColumnFilterUI.DropdownButtonAndPanel);

            if(!MainTBD.AllZonesOutput)
            {
                MessageBox.Show(RM.GetString("pnlGainsSetup_NotAllZonesOutput"), RM.GetString("Warning_Warning"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }


            //Returns true to indicate this panels Initialise method has finished successfully.
            return true;
        }

        /// <summary>
        /// Will take all values from reogrid and push the new profiles to the master TBD dictionary. Be sure that all values in case funciton.
        /// </summary>
        public override bool Validate()
        {
            // Validation where sheet data is transferred into large tbd.

            try
            {
                // Pushes the sheet values into the shared model. Any failure is shown to the user
                // and blocks the page change.
                readDataFromReoGridControl(reoGridControl1);

            }
            catch(Exception error)
            {
                MessageBox.Show(error.Message.ToString(), RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }


            // End of panel validation should include a save, to ensure that no data is lost even if run calculations fail.
            bool notsaved = true;
            // Saving is retried for as long as the user answers Yes, for example while the file is
            // open elsewhere. Answering No leaves the loop, and Validate still returns true so the
            // wizard can continue.
            while (notsaved)
            {
                try
                {
                    // Saving using new method so result is xlsx file.
                    if (!Directory.Exists(Path.GetDirectoryName(MainTBD.ReoGridSavePath))) { Directory.CreateDirectory(Path.GetDirectoryName(MainTBD.ReoGridSavePath)); }
                    reoGridControl1.Save(MainTBD.ReoGridSavePath, unvell.ReoGrid.IO.FileFormat.Excel2007);
                    notsaved = false;
                }
                catch (Exception)
                {
                    if (MessageBox.Show(RM.FmtStr("reoGridControl1_CannotSaveFile", MainTBD.ReoGridSavePath),
                    RM.GetString("Error_Error"), MessageBoxButtons.YesNo, MessageBoxIcon.Error) == DialogResult.No)
                    {
                        // This form will continue to generate excel even if no sve.
                        break;
                    }
                }
            }

            return true;
        }


        #region ------------- Simulation Information Grid  --------------



        private void sheet_AfterCellEdit(object sender, unvell.ReoGrid.Events.CellAfterEditEventArgs e)
        {
            try
            {
                // Could be passed in some other object like a ReoGridControl. So we cast it and if it is validated it will..
                // contain the values we need and not error.
                if (!(sender is unvell.ReoGrid.Worksheet sheet)) { throw new Exception("The edit event was triggered by an object that is not a worksheet"); }


                // The (string) cast throws if NewData is not a string. The outer catch turns that
                // into a message box.
                string errorMessage = cellDataValidationAndSetting(ref sheet, (string)e.NewData, e.Cell.Row, e.Cell.Column);

                // Grid doesn't update without this
                e.NewData = sheet[e.Cell.Row, e.Cell.Column];

                if (errorMessage != null)
                {
                    MessageBox.Show(errorMessage, RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

            }

            catch (Exception error)
            {
                MessageBox.Show(error.Message.ToString(), RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void sheet_CellDataChanged(object sender, CellEventArgs e)
        {
            try
            { 
                // Only edits to the room type column on the zones sheet trigger automatic
                // assignment of the occupancy and equipment profiles.
                if (e.Cell.Worksheet == reoGridControl1.Worksheets[RM.GetString("reoGridControl1_ZonesSheetName")] && e.Cell.Column == 3)
                {
                    unvell.ReoGrid.Worksheet workSheet = e.Cell.Worksheet;
                    int currentRow = e.Cell.Row;
                    applyOccAndEquipProfilesToZones(e, ref workSheet, currentRow);
                }  
            }
            catch (Exception error)
            {
                MessageBox.Show(error.Message.ToString(), RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void sheet_BeforePaste(object sender, BeforeRangeOperationEventArgs e)
        {
            try
            {
                // Could be passed in some other object like a ReoGridControl. So we cast it and if it is validated it will..
                // contain the values we need and not error.
                if (!(sender is unvell.ReoGrid.Worksheet sheet)) { throw new Exception("The paste event was triggered by an object that is not a worksheet"); }
                List<ErrorNodes> errorList = new List<ErrorNodes>();

                // Splits all the clip board text into an array of rows.
                string[] rows = Clipboard.GetText().Split(new string[] { "\r\n", "\n" }, StringSplitOptions.None);

                //Declare counting integers before for loop.
                int i = 0;
                int j = 0;

                for (int row = e.Range.Row; row <= e.Range.EndRow; row++)
                {

                    //Assigns i appropriately so that it is not out of bounds.
                    if (i >= rows.Count()) { i = 0; }


                    //Splits indexed row based upon "\t" (tab) character.
                    string[] values = rows[i].Split('\t');
                    
                    j = 0;

                    for (int col = e.Range.Col; col <= e.Range.EndCol; col++)
                    {
                        // j > numbers of values in row, break and move onto next row.
                        if (j >= values.Count()) { break; }
                        

                        // Gets cell from which paste is coming from and compares values between it and e.data.newdata.
                        // Error prevent is used if paste in area.
                        unvell.ReoGrid.Cell sheetCell = sheet.Cells[row, col];

                        // Makes sure paste doesnt write to read only cells.
                        if (sheetCell.IsReadOnly)
                        {
                            // j still advances past a read-only or hidden cell, so clipboard
                            // columns stay aligned with sheet columns.
                            j++;
                            // Column 1 is the zone name on the zones sheet and an hour column on
                            // the profile sheets. Its value labels the issue in the error list,
                            // and the header text is cut at the first "(" to drop the unit suffix.
                            errorList.Add(new ErrorNodes(RM.FmtStr("ReoGridControl1_Validation_Warning", RM.GetString("ReoGridControl1_Validation_ReadOnlyCell")), IssueType.Warning, sheet[row, 1].ToString(), sheet.ColumnHeaders[col].Text.Split('(').First()));

                            // Moves onto the next cell after a read only cell is hit.
                            continue;
                        }
                        // Makes sure paste doesnt write to a hidden cell
                        else if (sheetCell.IsVisible == false)
                        {
                            j++;
                            continue;
                        }


                        // Makes sure dropdown cells contains value that is an option.
                        if (sheetCell.Body is unvell.ReoGrid.CellTypes.DropdownListCell cell)
                        {
                            // Dropdown cells accept only an exact match with one of their items. A
                            // mismatch is reported and the cell keeps its old value.
                            if (cell.Items.Contains(values[j]))
                            {
                                sheet[row,col] = values[j];
                            }
                            else
                            {
                                errorList.Add(new ErrorNodes(RM.FmtStr("ReoGridControl1_Validation_Error", RM.GetString("ReoGridControl1_Validation_Dropdown")), IssueType.Error, sheet[row, 1].ToString(), sheet.ColumnHeaders[col].Text.Split('(').First()));
                            }
                            j++;
                        }
                        else
                        {
                            // Noramlly valdiate for if there is no dropdown menu.
                            string errorMessage = null;
                            // Every other cell goes through the same validation as a manual edit,
                            // so pasted data obeys the same rules.
                            errorMessage = cellDataValidationAndSetting(ref sheet, values[j], row, col);
                            if (errorMessage != null)
                            {
                                errorList.Add(new ErrorNodes(RM.FmtStr("ReoGridControl1_Validation_Error", errorMessage), IssueType.Error, sheet[row, 1].ToString(), sheet.ColumnHeaders[col].Text.Split('(').First()));
                            }
                            j++;
                        }
                    }      

                    i++;
                }

                if(errorList.Count != 0)
                {
                    ErrorForm error_form = new ErrorForm(errorList);
                    error_form.Show();
                }



            }

            catch (Exception error)
            {
                MessageBox.Show(RM.FmtStr("Error_PasteCouldNotComplete", error.Message.ToString()), RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Hand); 
            }

            // This should stop the copy from actually occuring, leaving only visuals above intact.
            e.IsCancelled = true;

        }


        private void reoGridControl1_CurrentWorksheetChanged(object sender, EventArgs e)
        {
            try
            { 
                if (!(sender is unvell.ReoGrid.ReoGridControl reoGridControl)) { throw new NullReferenceException("A control which is not a ReoGridControl has triggered a change in worksheet."); }

                // Worksheet 0 is always the zones sheet, because SetupReogridControlUI names the
                // initial sheet as Zones before adding the others.
                unvell.ReoGrid.Worksheet ZonesSheet = reoGridControl.Worksheets[0]; // Needed for later

                List<String> createdDropdowns = null;

                //Updates all dropdowns based upon profile names on the worksheet.
                switch (currentWorkSheetInt)
                {
                    case 0:
                        break;
                    case 1:
                        for (int i = 0; i < ZonesSheet.RowCount; i++)
                        {   
                            // Dropdowns are rebuilt only for rows whose cell is not read-only.
                            if (!ZonesSheet.Cells[i, 3].IsReadOnly)
                            {
                                // createdDropdowns starts as null. The first call fills it from
                                // the profile sheet and later rows reuse it, so each profile sheet
                                // is read only once.
                                applyDropdownToCell(reoGridControl.Worksheets[1], ref ZonesSheet, i, 4, ref createdDropdowns);
                            }                         
                        }
                        break;
                    case 2:
                        for (int i = 0; i < ZonesSheet.RowCount; i++)
                        {
                            if (!ZonesSheet.Cells[i, 4].IsReadOnly)
                            {
                                applyDropdownToCell(reoGridControl.Worksheets[2], ref ZonesSheet, i, 5, ref createdDropdowns);
                            }
                        }
                        break;
                    case 3:
                        for (int i = 0; i < ZonesSheet.RowCount; i++)
                        {
                            applyDropdownToCell(reoGridControl.Worksheets[3], ref ZonesSheet, i, 11, ref createdDropdowns);
                            applyDropdownToCell(reoGridControl.Worksheets[3], ref ZonesSheet, i, 12, ref createdDropdowns);
                        }
                        break;
                    case 4:
                        for (int i = 0; i < ZonesSheet.RowCount; i++)
                        {
                            applyDropdownToCell(reoGridControl.Worksheets[4], ref ZonesSheet, i, 7, ref createdDropdowns);
                            applyDropdownToCell(reoGridControl.Worksheets[4], ref ZonesSheet, i, 10, ref createdDropdowns);
                        }
                        break;
                    default:
                        throw new NotImplementedException("There are more than 5 sheets in the workbook, the worksheet change event does not expect this!");
                }


                // Will update current worksheet int to allow for smooth validation and dropdown creation.
                for (int i = 0; i < reoGridControl.Worksheets.Count(); i++)
                {
                    if (reoGridControl.Worksheets[i].Name == reoGridControl.CurrentWorksheet.Name)
                    {
                        currentWorkSheetInt = i;

                    }
                }

                
            }
            catch (Exception error)
            {
                MessageBox.Show(error.Message, RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void _sheet_BeforeRangeMove(object sender, BeforeCopyOrMoveRangeEventArgs e)
        {
            // Dragging ranges is blocked on every sheet. Moving cells would break the fixed column
            // layout that the reading and validation code depend on.
            e.IsCancelled = true;
        }
        #endregion


        #region ------ Method Zone (All private non UI interaction methods pertaining to class) ------

        /// <summary>
        /// Will setup the appearance and usability of the reogrid control.
        /// </summary>
        private void SetupReogridControlUI()
        {
            // An empty context menu replaces the default sheet tab menu, so users cannot add,
            // delete or rename sheets. The fixed sheet indices and names used throughout depend on
            // that.
            reoGridControl1.SheetTabContextMenuStrip = new ContextMenuStrip();

            //       ---- Zones Sheet
            unvell.ReoGrid.Worksheet ZonesSheet = reoGridControl1.CurrentWorksheet;
            ZonesSheet.Name = RM.GetString("reoGridControl1_ZonesSheetName");
            // Autofill series increments are turned off so that dragging a value copies it
            // unchanged.
            ZonesSheet.UseAutoFillSerial = false;

            ZonesSheet.ColumnHeaders[0].Text = "GUID";                                    // Col(0) - Hidden
            ZonesSheet.ColumnHeaders[1].Text = RM.GetString("reoGridControl1_ZonesSheet_ZoneName");         // Col(1) - ReadOnly
            ZonesSheet.ColumnHeaders[2].Text = RM.FmtStr("reoGridControl1_ZonesSheet_FloorArea","m²");      // Col(2) - ReadOnly
            ZonesSheet.ColumnHeaders[3].Text = RM.GetString("reoGridControl1_ZonesSheet_RoomType");         // Col(3) - Dropdown
            ZonesSheet.ColumnHeaders[4].Text = RM.GetString("reoGridControl1_ZonesSheet_OccupancyProfile"); // Col(4) - Dropdown
            ZonesSheet.ColumnHeaders[5].Text = RM.GetString("reoGridControl1_ZonesSheet_EquipmentProfile"); // Col(5) - Dropdown
            ZonesSheet.ColumnHeaders[6].Text = RM.FmtStr("reoGridControl1_ZonesSheet_LightingLoad","W/m²"); // Col(6) - Editable
            ZonesSheet.ColumnHeaders[7].Text = RM.GetString("reoGridControl1_ZonesSheet_LightingSchedule");// Col(7) - Dropdown
            ZonesSheet.ColumnHeaders[8].Text = RM.FmtStr("reoGridControl1_ZonesSheet_Infiltration","ach");// Col(8) - Editable
            ZonesSheet.ColumnHeaders[9].Text = RM.FmtStr("reoGridControl1_ZonesSheet_Ventilation","ach");  // Col(9) - Editable
            ZonesSheet.ColumnHeaders[10].Text = RM.GetString("reoGridControl1_ZonesSheet_VentilationSch"); // Col(10) - Dropdown
            ZonesSheet.ColumnHeaders[11].Text = RM.GetString("reoGridControl1_ZonesSheet_HeatingThermostat");// Col(11) - Dropdown
            ZonesSheet.ColumnHeaders[12].Text = RM.GetString("reoGridControl1_ZonesSheet_CoolingThermostat"); // Col(12) - Dropdown
            ZonesSheet.ColumnHeaders[13].Text = RM.FmtStr("reoGridControl1_ZonesSheet_PipeworkHeatLoss","W");// Col(13) - Editable
            ZonesSheet.ColumnHeaders[14].Text = RM.GetString("reoGridControl1_ZonesSheet_ReportCriteriaColHead"); // Col(14) - Dropdown
            ZonesSheet.ColumnHeaders[15].Text = RM.GetString("reoGridControl1_ZonesSheet_WindSpeedColHead") + " " + _defaultWindSpeed.GetUnitString(); // Col(15) - Editable

            // Set after the headers. The column indices 0 to 15 are fixed and used directly when
            // reading and writing zone rows.
            ZonesSheet.ColumnCount = 16;

            // should be OK and will not break other mehtods and validation.
            ZonesSheet.HideColumns(0, 1);

            // Will set the widths of certain columns manually so that everything will appear a lot neater.
            ZonesSheet.SetColumnsWidth(1, 1, 200);
            ZonesSheet.SetColumnsWidth(2, 1, 120);
            ZonesSheet.SetColumnsWidth(3, 1, 200);
            ZonesSheet.SetColumnsWidth(4, 2, 160);
            ZonesSheet.SetColumnsWidth(6, 1, 150);
            ZonesSheet.SetColumnsWidth(7, 1, 200);
            ZonesSheet.SetColumnsWidth(8, 2, 135);
            ZonesSheet.SetColumnsWidth(10, 1, 200);
            ZonesSheet.SetColumnsWidth(11, 2, 160);
            ZonesSheet.SetColumnsWidth(13, 1, 160);
            ZonesSheet.SetColumnsWidth(14, 1, 160);
            ZonesSheet.SetColumnsWidth(15, 1, 135);


            //       ---- Occupancy Sheet
            unvell.ReoGrid.Worksheet Occupancysheet = reoGridControl1.CreateWorksheet(RM.GetString("reoGridControl1_OccupancySheetName"));
            reoGridControl1.AddWorksheet(Occupancysheet);
            Occupancysheet.UseAutoFillSerial = false;

            Occupancysheet.ColumnHeaders[0].Text = RM.GetString("reoGridControl1_OccupancySheet_ProName");
            Occupancysheet.ColumnHeaders[1].Text = "00-01";
            Occupancysheet.ColumnHeaders[2].Text = "01-02";
            Occupancysheet.ColumnHeaders[3].Text = "02-03";
            Occupancysheet.ColumnHeaders[4].Text = "03-04";
            Occupancysheet.ColumnHeaders[5].Text = "04-05";
            Occupancysheet.ColumnHeaders[6].Text = "05-06";
            Occupancysheet.ColumnHeaders[7].Text = "06-07";
            Occupancysheet.ColumnHeaders[8].Text = "07-08";
            Occupancysheet.ColumnHeaders[9].Text = "08-09";
            Occupancysheet.ColumnHeaders[10].Text = "09-10";
            Occupancysheet.ColumnHeaders[11].Text = "10-11";
            Occupancysheet.ColumnHeaders[12].Text = "11-12";
            Occupancysheet.ColumnHeaders[13].Text = "12-13";
            Occupancysheet.ColumnHeaders[14].Text = "13-14";
            Occupancysheet.ColumnHeaders[15].Text = "14-15";
            Occupancysheet.ColumnHeaders[16].Text = "15-16";
            Occupancysheet.ColumnHeaders[17].Text = "16-17";
            Occupancysheet.ColumnHeaders[18].Text = "17-18";
            Occupancysheet.ColumnHeaders[19].Text = "18-19";
            Occupancysheet.ColumnHeaders[20].Text = "19-20";
            Occupancysheet.ColumnHeaders[21].Text = "20-21";
            Occupancysheet.ColumnHeaders[22].Text = "21-22";
            Occupancysheet.ColumnHeaders[23].Text = "22-23";
            Occupancysheet.ColumnHeaders[24].Text = "23-00";
            Occupancysheet.ColumnCount = 25;

            Occupancysheet.SetColumnsWidth(0, 1, 300);
            // Hour columns 1 to 24 hold one value per hour of the day, and
            // readDataFromReoGridControl reads exactly these 24 into the profile array.
            Occupancysheet.SetColumnsWidth(1, Occupancysheet.ColumnCount, 50);

            //        ---- Gains Sheet
            reoGridControl1.CopyWorksheet(1, 2, RM.GetString("reoGridControl1_EquipmentSheetName"));

            // ---- Thermostats Sheet.
            reoGridControl1.CopyWorksheet(1, 3,RM.GetString("reoGridControl1_ThermostatSheetName"));

            // ---- Schedules Sheet.
            reoGridControl1.CopyWorksheet(1, 4, RM.GetString("reoGridControl1_SchedulesSheetName"));

            // Add all event handlers to every sheet.
            foreach (unvell.ReoGrid.Worksheet sheet in reoGridControl1.Worksheets)
            {
                sheet.BeforePaste += sheet_BeforePaste;
                sheet.CellDataChanged += sheet_CellDataChanged;
                sheet.AfterCellEdit += sheet_AfterCellEdit;
                sheet.BeforeRangeMove += _sheet_BeforeRangeMove;
            }
        }

        /// <summary>
        /// Makes a reogrid cell readonly and grey text so you can't edit it.
        /// </summary>
        /// <param name="cell"></param>
        private void makeCellReadOnly(unvell.ReoGrid.Cell cell)
        {
            cell.IsReadOnly = true;
            cell.Style.TextColor = Color.DimGray;
        }

        private void makeCellEditable(unvell.ReoGrid.Cell cell)
        {
            cell.IsReadOnly = false;
            cell.Style.TextColor = Color.Black;
        }

        private unvell.ReoGrid.CellTypes.DropdownListCell MakeDropdown(string[] values)
        {
            object[] options = values;
            unvell.ReoGrid.CellTypes.DropdownListCell dropdownCell = new unvell.ReoGrid.CellTypes.DropdownListCell(options);
            dropdownCell.PullDownOnClick = false;
            return dropdownCell;
        }

        private void readDataFromReoGridControl(unvell.ReoGrid.ReoGridControl control)
        {

            // Switches the ventilation column back to ACH before anything is read, so the values
            // passed to setZoneDouble for column 9 are air changes per hour. This call returns at
            // once if the unit is already ACH.
            aCHToolStripMenuItem_Click(null, null);

            //Occupancy schedules must be updated so that it can be read in even if it has been changed.
            foreach (var profile in MainTBD.ProfilesDict.Where(kvp => kvp.Value.CustomProfile != false).ToDictionary(kvp => kvp.Key, kvp => kvp.Value))
            {
                MainTBD.ProfilesDict.Remove(profile.Key);
            }

            // Updates profile dictionaries with new/updated values that could have been inputted into datagridview. Must be validated as each cell is changed.
            for (int i = 1; i <= 4; i++)
            {
                unvell.ReoGrid.Worksheet workSheet = control.Worksheets[i];

                int j = 0;
                while (workSheet[j, 0] != null)
                {
                    string name = workSheet.Cells[j, 0].Data.ToString();

                    // A name still in the dictionary belongs to a built-in profile, because custom
                    // ones were just removed. It is skipped so that built-in values are never
                    // overwritten from the sheet.
                    if (MainTBD.ProfilesDict.ContainsKey(name))
                    {
                        j++;
                        continue;
                    }


                    float[] floatArray = new float[24];
                    string message = null;


                    // Must grab the value directly from the sheet, save time later by not going through the datagridview.
                    for (int k = 1; k < 25; k++)
                    {

                        // Sheet index 3 is the thermostat sheet, which allows values from -50 to
                        // 150. The other profile sheets accept only values of zero or more. An
                        // empty hour cell fails both checks and ends up in the else branch.
                        if (i != 3 && workSheet[j, k] != null && numericalValidation(workSheet.Cells[j, k].Data.ToString(), out message))
                        {
                            float.TryParse(workSheet.Cells[j, k].Data.ToString(), out floatArray[k - 1]);
                        }
                        else if (i == 3 && workSheet[j, k] != null && numericalValidationThermostat(workSheet.Cells[j, k].Data.ToString(), out message))
                        {
                            float.TryParse(workSheet.Cells[j, k].Data.ToString(), out floatArray[k - 1]);
                        }
                        else
                        {
                            // The offending sheet is brought to the front before the throw, so the
                            // user can see the profile that failed.
                            control.CurrentWorksheet = workSheet;
                            // message is still null when the hour cell was empty, because no
                            // validator ran. In that case a generic null-cell message naming the
                            // profile is used instead.
                            if (message == null) { message = RM.FmtStr("pnlGains_NullProfileCell",name); }
                            throw new Exception(message);
                        }

                    }

                    //Just making a new profile to be updated, as the value must have been changed by the excel logic.
                    ProfileType profileType;
                    // The sheet order 1 to 4 (occupancy, equipment, thermostat, schedule) must
                    // match the order in which SetupReogridControlUI creates and copies the
                    // worksheets.
                    switch (i)
                    {
                        case 1:
                            profileType = ProfileType.Occupancy;
                            break;
                        case 2:
                            profileType = ProfileType.Equipment;
                            break;
                        case 3:
                            profileType = ProfileType.Thermostat;
                            break;
                        case 4:
                            profileType = ProfileType.Schedule;
                            break;
                        default:
                            profileType = ProfileType.Occupancy;
                            break;
                    }

                    Profiles profile = new Profiles(name,profileType , floatArray, true);
                    MainTBD.ProfilesDict.Add(name, profile);


                    j++;
                }


            }

            // Updated zone data dictionary with occupancy, and equipment profiles.
            unvell.ReoGrid.Worksheet ZonesSheet = control.Worksheets[0];
            ZoneData currentZone = null;

            int currentRow = 0;
            string messageString = null;

            //Script to update zone gains profiles, loads, and schedules.
            while (ZonesSheet[currentRow, 0] != null) 
            {
                // A GUID with no matching zone is skipped without error. This can happen when the
                // sheet is reloaded from a saved file.
                if (!MainTBD.ZoneDataDict.ContainsKey(ZonesSheet[currentRow, 0].ToString()))
                {
                    currentRow++;
                    continue;
                }

                currentZone = MainTBD.ZoneDataDict[ZonesSheet[currentRow, 0].ToString()];

                // Sets room type of zone from GUI save.
                currentZone.setRoomType(ZonesSheet[currentRow, 3].ToString(),ZonesSheet[currentRow, 4].ToString(), ZonesSheet[currentRow, 5].ToString());


                // Sets lighting load to float val of cell.
                if (!setZoneDouble(ZonesSheet[currentRow, 6].ToString(), currentZone, PropertySelect.LightingLoad, out messageString))
                {
                    throw new Exception(messageString);
                }

                
                // Sets lighting schedule to schedule from profilesdict
                currentZone.setProfile(ZonesSheet[currentRow, 7].ToString(), ProfileSelect.Lighting);

                // Sets infiltration to float val of cell.
                if (!setZoneDouble(ZonesSheet[currentRow, 8].ToString(), currentZone, PropertySelect.Infiltration, out messageString))
                {
                    throw new Exception(messageString);
                }

                // Sets ventilation to float val of cell.
                if (!setZoneDouble(ZonesSheet[currentRow, 9].ToString(), currentZone, PropertySelect.Ventilation, out messageString))
                {
                    throw new Exception(messageString);
                }

                // Sets ventilation schedule to schedule from profilesdict

                currentZone.setProfile(ZonesSheet[currentRow, 10].ToString(), ProfileSelect.Ventilation);

                // Sets heating thermostat to the one selected on the dropdown menu.

                currentZone.setProfile(ZonesSheet[currentRow, 11].ToString(), ProfileSelect.Heating);

                // Sets cooling thermostat to the one selected on the dropdown menu.
                currentZone.setProfile(ZonesSheet[currentRow, 12].ToString(), ProfileSelect.Cooling);

                // Sets pipe work heat loss.
                if (!setZoneDouble(ZonesSheet[currentRow, 13].ToString(), currentZone, PropertySelect.PipeHeatLoss, out messageString))
                {
                    throw new Exception(messageString);
                }

                // Sets the report criteria
                if (ZonesSheet[currentRow, 14].ToString() == RM.GetString("CriteriaOptions_NaturalVent"))
                {
                    currentZone.ReportCriteria = ReportCriteria.NatVent;
                }
                else if (ZonesSheet[currentRow, 14].ToString() == RM.GetString("CriteriaOptions_MechVent"))
                {
                    currentZone.ReportCriteria = ReportCriteria.MechVent;
                }          
                else
                {
                    throw new Exception(RM.FmtStr("CriteriaOptions_Error", currentZone.ZoneName));
                }

                // Sets the wind speed of the zone.
                    double currentWindSpeed;
                    // An empty wind speed cell falls back to the minimum display value. Text that
                    // cannot be parsed is also stored as that minimum.
                    object windSpeedText = ZonesSheet[currentRow, 15] == null ? _defaultWindSpeed.GetDisplayVal() : ZonesSheet[currentRow, 15];
                    _windSpeed.SetDisplayVal(double.TryParse(windSpeedText.ToString(), out currentWindSpeed) ? currentWindSpeed : _defaultWindSpeed.GetDisplayVal());
                    currentZone.WindSpeed = _windSpeed.GetSIVal();
                    // This compares currentWindSpeed, which TryParse sets to 0 on failure, so
                    // unparseable text is stored as the minimum and then still throws here.
                    if (currentWindSpeed < _defaultWindSpeed.GetDisplayVal())
                    {
                        throw new Exception($"Wind speed for zone {ZonesSheet[currentRow, 1]} (row {currentRow+1}) must be at least {_defaultWindSpeed.GetDisplayString()}.");
                    }

                currentRow++;
            }

        }

        private void addProfilesToSheet(ref unvell.ReoGrid.Worksheet sheet, IEnumerable<KeyValuePair<string, Profiles>> profileDict, ref int currentRow)
        {
            foreach (KeyValuePair<String, Profiles> profile in profileDict)
            {
                sheet[currentRow, 0] = profile.Value.profileName;
                if (!profile.Value.CustomProfile) { makeCellReadOnly(sheet.Cells[currentRow, 0]); }

                for (int i = 1; i <= 24; i++)
                {
                    // Each hour is shown rounded to 2 decimals. Reading the sheet back therefore
                    // stores the rounded value.
                    sheet[currentRow, i] = Math.Round((double)profile.Value.ObtainProfile[i - 1],2).ToString();
                    if (!profile.Value.CustomProfile) { makeCellReadOnly(sheet.Cells[currentRow, i]); }
                }

                // Originally i was to be the row number outside of the profiles dictionary lookup, but this can be used for reference as well as a count. Also no increment happening in for loop.
                currentRow = currentRow + 1;



            }
        }

        /// <summary>
        /// Will apply the correct occupancy and equipment gains profiles to the zone being edited based upon room type.
        /// </summary>
        /// <param name="e"></param>
        /// <param name="sheet"></param>
        /// <param name="currentRow"></param>
        private void applyOccAndEquipProfilesToZones(unvell.ReoGrid.Events.CellEventArgs e, ref unvell.ReoGrid.Worksheet sheet, int currentRow)
        {
            // Column index will always have to be 4 for occupancy as we are on the zones page.
            if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_Studio"))
            {
                sheet[currentRow, 4] = RM.GetString("ProfileName_StudioOcc");
                sheet[currentRow, 5] = RM.GetString("ProfileName_LivingRoomKitchenGains");

            }
            else if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_1BedAptLivingRoomKitchen"))
            {
                sheet[currentRow, 4] = RM.GetString("ProfileName_1BedAptLivingKitchenOcc");
                sheet[currentRow, 5] = RM.GetString("ProfileName_LivingRoomKitchenGains");

            }
            else if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_1BedAptLivingRoom"))
            {
                sheet[currentRow, 4] = RM.GetString("ProfileName_1BedAptLivingRoomOcc");
                sheet[currentRow, 5] = RM.GetString("ProfileName_LivingRoomGains");

            }
            else if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_1BedAptKitchen"))
            {
                sheet[currentRow, 4] = RM.GetString("ProfileName_1BedAptKitchenOcc");
                sheet[currentRow, 5] = RM.GetString("ProfileName_KitchenGains");

            }
            else if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_2BedAptLivingRoomKitchen"))
            {
                sheet[currentRow, 4] = RM.GetString("ProfileName_2BedAptLivingKitchenOcc");
                sheet[currentRow, 5] = RM.GetString("ProfileName_LivingRoomKitchenGains");

            }
            else if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_2BedAptLivingRoom"))
            {
                sheet[currentRow, 4] = RM.GetString("ProfileName_2BedAptLivingRoomOcc");
                sheet[currentRow, 5] = RM.GetString("ProfileName_LivingRoomGains");

            }
            else if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_2BedAptKitchen"))
            {
                sheet[currentRow, 4] = RM.GetString("ProfileName_2BedAptKitchenOcc");
                sheet[currentRow, 5] = RM.GetString("ProfileName_KitchenGains");

            }
            else if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_3BedAptLivingRoomKitchen"))
            {
                sheet[currentRow, 4] = RM.GetString("ProfileName_3BedAptLivingKitchenOcc");
                sheet[currentRow, 5] = RM.GetString("ProfileName_LivingRoomKitchenGains");

            }
            else if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_3BedAptLivingRoom"))
            {
                sheet[currentRow, 4] = RM.GetString("ProfileName_3BedAptLivingRoomOcc");
                sheet[currentRow, 5] = RM.GetString("ProfileName_LivingRoomGains");

            }
            else if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_3BedAptKitchen"))
            {
                sheet[currentRow, 4] = RM.GetString("ProfileName_3BedAptKitchenOcc");
                sheet[currentRow, 5] = RM.GetString("ProfileName_KitchenGains");

            }
            else if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_DoubleBedroom"))
            {
                sheet[currentRow, 4] = RM.GetString("ProfileName_DoubleBedroomOcc");
                sheet[currentRow, 5] = RM.GetString("ProfileName_BedroomGains");

            }
            else if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_SingleBedroom"))
            {
                sheet[currentRow, 4] = RM.GetString("ProfileName_SingleBedroomOcc");
                sheet[currentRow, 5] = RM.GetString("ProfileName_BedroomGains");

            }
            else if (e.Cell.DisplayText == RM.GetString("RoomTypeOptions_Other"))
            {
                // "Other" clears both cells. The dropdowns rebuilt below then fall back to the
                // first profile in each list.
                sheet[currentRow, 4] = "";
                sheet[currentRow, 5] = "";

            }


            // Must update dropdown for both occupancy and gains with sheets read in.
            List<String> previousCreatedDropdown = null;

            // Run twice to get previously created list from one sheet.

            unvell.ReoGrid.Worksheet readSheetOccupancy = reoGridControl1.Worksheets[RM.GetString("reoGridControl1_OccupancySheetName")];
            applyDropdownToCell(readSheetOccupancy, ref sheet, currentRow, 4, ref previousCreatedDropdown);

            // Reset so the equipment dropdown is built from the equipment sheet, not from the
            // occupancy names gathered above.
            previousCreatedDropdown = null;

            unvell.ReoGrid.Worksheet readSheetEquipment = reoGridControl1.Worksheets[RM.GetString("reoGridControl1_EquipmentSheetName")];
            applyDropdownToCell(readSheetEquipment, ref sheet, currentRow, 5, ref previousCreatedDropdown);


        }

        /// <summary>
        /// Reads the dropdown values from a sheet, and inserts a new dropdown into a passed worksheet, with some previous selection logic.
        /// </summary>
        /// <param name="readSheet"></param>
        /// <param name="zonesSheet"></param>
        private void applyDropdownToCell(unvell.ReoGrid.Worksheet readSheet, ref unvell.ReoGrid.Worksheet zonesSheet, int currentRow, int currentCol, ref List<String> previousCreatedList)
        {
            // Reading from a worksheet cell is different from a normal cell, must convert it to string first.
            string currentString = null;
            if (zonesSheet[currentRow, currentCol] != null)
            {
                currentString = zonesSheet[currentRow, currentCol].ToString();
            }

            // Will read in values from a particular worksheet, and then create a dropdown if it is able to.
            int pro = 0;
            if (previousCreatedList is null)
            {
                previousCreatedList = new List<string>();
                while (readSheet[pro, 0] != null)
                {
                    previousCreatedList.Add(readSheet[pro, 0].ToString());
                    pro++;
                }
            }

            unvell.ReoGrid.CellTypes.DropdownListCell newDropdown = MakeDropdown(previousCreatedList.ToArray());
            // Assigning the dropdown body clears the old value, so it was captured beforehand in
            // currentString.
            zonesSheet[currentRow, currentCol] = newDropdown;

            // if previously began the validation then it will reapply the previous value as long as it appears in the lists.
            if (currentString != null && previousCreatedList.Contains(currentString))
            {
                zonesSheet[currentRow, currentCol] = currentString;
                return;
            }

            // When the previous value is no longer a listed profile, the first profile is picked.
            // First() throws if the source sheet has no profiles.
            zonesSheet[currentRow, currentCol] = previousCreatedList.First();



        }

        private void validateProfilesOnScreen(unvell.ReoGrid.Worksheet readSheet, out List<String> createNameList)
        {
            int pro = 0;
            string errorString = null;
            createNameList = new List<string>();
            
            while (readSheet[pro,0] != null)
            {
                
                for (int num = 1; num <= 24; num++)
                {
                    if (readSheet[pro, num] is null || (currentWorkSheetInt != 3 && !numericalValidation(readSheet[pro, num].ToString(), out errorString) || (currentWorkSheetInt == 3 && !numericalValidationThermostat(readSheet[pro, num].ToString(), out errorString))))
                    {
                        throw new Exception(RM.FmtStr("ReoGridControl1_Validation_LeaveSheetError",pro.ToString(), num.ToString()));
                    }
                }

                pro++;
            }
            
        }

        /// <summary>
        /// Will validate inputted data into a cell based upon what sheet you are on and what column you are in.
        /// </summary>
        /// <param name="sheet"></param>
        /// <param name="newData"></param>
        /// <param name="cellRow"></param>
        /// <param name="cellCol"></param>
        /// <returns></returns>
        private string cellDataValidationAndSetting(ref unvell.ReoGrid.Worksheet sheet, string newData, int cellRow, int cellCol)
        {
            string errorMessage = null;

            // The branch is chosen by currentWorkSheetInt, not by the sheet passed in. That field
            // is only updated in reoGridControl1_CurrentWorksheetChanged, so it must match the
            // active sheet.
            switch (currentWorkSheetInt)
            {
                case 0:     // This is the zones worksheet.

                    // On the zones sheet every edited value is checked as a number of zero or
                    // more. Text that fails the check is not written back, and the error message
                    // is returned instead.
                    if (numericalValidation(newData, out errorMessage))
                    {
                        sheet[cellRow, cellCol] = newData;
                    }   
                    break;

                // Cases 1, 2 and 4 fall through to share the same non-negative check. Case 3
                // (thermostats) uses a wider range that allows negative setpoints.
                case 1:     // Occupancy sheet (no break needed this is a profile sheet)

                case 2:     // Gains sheet

                case 4:     // Schedules sheet.

                    // need to check that the profile name doesn't already exist in profile dictionary, we add 1 until it doesnt !!!
                    if (cellCol == 0) // This is the name cell
                    {
                        // The name is written back even when a clash was found, in its renamed
                        // form with "(1)" appended. The returned message then just informs the
                        // user.
                        checkProfileNameDoesntAlreadyExist(ref newData, out errorMessage);
                        sheet[cellRow, cellCol] = newData;
                    }
                    else
                    {
                        // numerical validation.
                        if (numericalValidation(newData, out errorMessage))
                        {
                            sheet[cellRow, cellCol] = newData;
                        }
                    }

                    break;
                case 3: // Thermostats sheet

                    // need to check that the profile name doesn't already exist in profile dictionary, we add 1 until it doesnt !!!
                    if (cellCol == 0) // This is the name cell
                    {
                        checkProfileNameDoesntAlreadyExist(ref newData, out errorMessage);
                        sheet[cellRow, cellCol] = newData;
                    }
                    else
                    {
                        // numerical validation.
                        if (numericalValidationThermostat(newData, out errorMessage))
                        {
                            sheet[cellRow, cellCol] = newData;
                        }
                    }
                    break;

                default:
                    // This should never fire off to begin with but the mainpanel will cover most errors if it does.
                    throw new NotImplementedException("An unexpected sheet has been selected");
                    
            }

            return errorMessage;
        }


        /// <summary>
        /// Runs if readsheet is either "occupancy or "gains" key, and opens error message if validation fails.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="returnedString"></param>
        /// <returns></returns>
        private bool numericalValidation(string value, out string returnedString)
        {
            // Accepts any value that parses as a double and is zero or more. Negative numbers and
            // non-numeric text are rejected with a message.
            double result;
            // Will give exception for null data or if it is barred out as a non 0 int. If there is an issue we show user error message using out param.
            if (!double.TryParse(value, out result))
            {
                returnedString = RM.FmtStr("ReoGridControl1_Validation_NotANumber",value);
                return false;
            }
            else if (result < 0)
            {
                returnedString = RM.FmtStr("ReoGridControl1_Validation_SmallerThanZero", value);
                return false;
            }

            returnedString = null;
            return true;
        }

        /// <summary>
        /// Runs if readsheet is the "thermostats" key, and opens error message if validation fails.
        /// </summary>
        /// <param name="value"></param>
        /// <param name="returnedString"></param>
        /// <returns></returns>
        private bool numericalValidationThermostat(string value, out string returnedString)
        {
            double result;
            // Will give exception for null data or if it is barred out as a non 0 int. If there is an issue we show user error message using out param.
            if (!double.TryParse(value, out result))
            {
                returnedString = RM.FmtStr("ReoGridControl1_Validation_NotANumber", value);
                return false;
            }
            else if (result < -50|| result > 150)
            {
                returnedString = RM.FmtStr("ReoGridControl1_Validation_thermostatCheck", value);
                return false;
            }


            returnedString = null;
            return true;
        }

        /// <summary>
        /// Validation method to make sure we cannot continue to add profile names with the same name on top of each other. Rename them if they already exist.
        /// </summary>
        /// <param name="name"></param>
        /// <param name="returnedProblemsString"></param>
        private void checkProfileNameDoesntAlreadyExist(ref string name, out string returnedProblemsString)
        {

            // Grabs all profile names currently inputted and reads them in as a list.
            List<string> allCurrentNames = new List<string>();
            string errorMessage = null;
            int j = 0;
            for (int i = 1; i < 5; i++)
            {
                j = 0;
                // Collects every name on sheets 1 to 4 (all profile sheets), reading each until
                // its first empty name cell. The name being checked may already be in this list if
                // it was written earlier.
                while (reoGridControl1.Worksheets[i][j, 0]?.ToString() != null)
                {
                    allCurrentNames.Add(reoGridControl1.Worksheets[i][j, 0].ToString());
                    j++;
                }
            }
            bool finished = false;

            while(finished != true)
            {
                // Each collision appends "(1)" again, so "A" becomes "A(1)" and then "A(1)(1)".
                // The error message keeps the first clashing name.
                if (allCurrentNames.Contains(name))
                {
                    if (errorMessage == null)
                    {
                        errorMessage = RM.FmtStr("ReoGridControl1_Validation_ProNameExists", name);
                    }

                    name = name + "(1)";
                }
                else
                {
                    finished = true;
                }
            }

            returnedProblemsString = errorMessage;
        }

        /// <summary>
        /// This gets round the overriding behaviour of the autofill feature of the reogrid control.
        /// </summary>
        /// <param name="cell"></param>
        /// <param name="resourceString"></param>
        private void autofillCheck(unvell.ReoGrid.Cell cell, string resourceString)
        {
            // TimeSpan.Seconds is only the whole-seconds component (0 to 59), so this really means
            // "at least 2 seconds since the last message". It throttles repeated error boxes
            // during an autofill.
            if((DateTime.Now - storedTime).Seconds > 1.5)
            {
                MessageBox.Show(RM.GetString(resourceString), RM.GetString("Error_Error"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                storedTime = DateTime.Now;
            }
            // The cell is reset to 0 whether or not the message box was shown.
            cell.Data = 0;
        }

        private bool setZoneDouble(string cellValue, ZoneData zone, PropertySelect property, out string errorString)
        {
            if (double.TryParse(cellValue, out var result))
            {
                switch (property)
                {
                    case PropertySelect.LightingLoad:
                        zone.LightingLoad = result;
                        break;
                    case PropertySelect.Infiltration:
                        zone.Infiltration = result;
                        break;
                    case PropertySelect.Ventilation:
                        // Value read is in same units as TAS, which might not be the same as sheet units.
                        zone.VentUnit = _ventUnit;
                        // The value is stored with the zone's unit set to the sheet's current
                        // unit, then the unit is reset to ACH. In practice
                        // readDataFromReoGridControl switches the sheet to ACH before it reads, so
                        // _ventUnit is ACH at this point.
                        zone.Ventilation = Math.Round(result,6);
                        zone.VentUnit = ZoneData.VentAirFlowUnit.ACH;
                        break;
                    case PropertySelect.PipeHeatLoss:
                        zone.PipeWorkHeatLoss = result;
                        break;
                    default:
                        throw new Exception("Unexpected property type selected");
                }

                errorString = null;
                return true;
            }
            errorString = RM.FmtStr("ReoGridControl1_Validation_lateNumericalError", zone.ZoneName);
            return false;

        }


        /// <summary>
        /// Opens a saved reogrid sheet, for automation purposes.
        /// </summary>
        /// <param name="filepath"></param>
        public void loadReogrid(string filepath)
        {
            reoGridControl1.Load(filepath, unvell.ReoGrid.IO.FileFormat.Excel2007);
        }

        private void lsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Returns early when the unit is unchanged, because converting again would scale the
            // values twice.
            if (_ventUnit == ZoneData.VentAirFlowUnit.LS) { return;}
            UpdateVentUnit(ZoneData.VentAirFlowUnit.LS, "l/s",ConvertToLS);
        }

        
        private void aCHToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (_ventUnit == ZoneData.VentAirFlowUnit.ACH) { return; }
            UpdateVentUnit(ZoneData.VentAirFlowUnit.ACH, "ACH", ConvertToACH);
        }

        private void UpdateVentUnit(ZoneData.VentAirFlowUnit newUnit, string displayText, Func<ZoneData, double, double> convertFunction)
        {
            _ventUnit = newUnit;
            tsVentUnit.Text = displayText;
            var sheet = reoGridControl1.Worksheets[0];
            sheet.ColumnHeaders[9].Text = RM.FmtStr("reoGridControl1_ZonesSheet_Ventilation", displayText);
            UpdateVentInTable(sheet, convertFunction);
            
            
        }

        /// <summary>
        /// Converts the ventilation values of the Zones sheet to the selected unit.
        /// </summary>
        /// <param name="sheet"></param>
        /// <param name="convertFunction"></param>
        private void UpdateVentInTable(unvell.ReoGrid.Worksheet sheet, Func<ZoneData, double, double> convertFunction)
        {
            // Will update the values in the table to reflect the updated units.
            ZoneData currentZone = null;
                
            int currentRow = 0;

            while (sheet[currentRow, 0] != null)
            {
                if (!MainTBD.ZoneDataDict.ContainsKey(sheet[currentRow, 0].ToString()))
                {
                    currentRow++;
                    continue;
                }

                currentZone = MainTBD.ZoneDataDict[sheet[currentRow, 0].ToString()];
                var vol = currentZone.Volume;
                // double.Parse throws on an empty or non-numeric ventilation cell.
                var ventValue = double.Parse(sheet[currentRow, 9].ToString());

                var result = convertFunction.Invoke(currentZone,ventValue);
                sheet[currentRow, 9] = result;

                currentRow++;
            }

            FormatColumn(sheet, currentRow);
        }

        private double ConvertToLS(ZoneData zone, double vent)
        {
            // Converts air changes per hour to litres per second: volume in m³ times 1000 gives
            // litres, divided by 3600 seconds. For example, 2 ACH in a 36 m³ room gives
            // 2*36*1000/3600 = 20 l/s.
            return (vent * zone.Volume * 1000) / 3600;
        }
        private double ConvertToACH(ZoneData zone, double vent)
        {
            // The inverse of ConvertToLS. For example, 20 l/s in a 36 m³ room gives
            // 20/36*3600/1000 = 2 ACH.
            return (vent / zone.Volume) * 3600 / 1000;
        }

        private void FormatColumn(unvell.ReoGrid.Worksheet sheet, int lastRow)
        {
            // Make sure there are only 2 decimal places in vent
            sheet.SetRangeDataFormat($"J1:J{lastRow}",
                unvell.ReoGrid.DataFormat.CellDataFormatFlag.Number,
                new unvell.ReoGrid.DataFormat.NumberDataFormatter.NumberFormatArgs
                {
                    DecimalPlaces = 2,
                    UseSeparator = true
                });
        }
        #endregion
    }
}
