using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using EDSL.Controls;
using TBD;
using TM59Wizard.Other;
using GALDAVIA;
using Construction = TBD.Construction;
using System.IO;
using System.Threading;

namespace TM59Wizard.Data
{
    /// <summary>
    /// Wraps one open TBD file. Every edit method throws once Close has released the document, and
    /// Close runs automatically when a simulation ends or fails.
    /// </summary>
    public class HelperTBD
    {
        #region Private Class Variables
        private TBDDocument helperTBD = new TBDDocument();
        private string filepathField;                           // The path to the TBD file
        private string TSDFilepathField;                        // The path to the TSD file
        private string progressStringField = RM.GetString("UI_Update_Pending");         // A string representation of the status of the simulation
        private WinMessageInterceptor watcher;                  // Listens for simulationAPI progress messages.
        private DateTime? simStartTimeField;                    // The time that the simulation started (assigned when the simulation reports its start)
        private DateTime? simEndTimeField;                      // The time that the simulation ended (assigned when the simulation reports its end)
        #endregion

        public delegate void HelperTBDProgressChangedEventHandler();
        public delegate void HelperTBDAllSimulationsDoneEventHandler();
        public event HelperTBDProgressChangedEventHandler ProgressChanged;
        public event HelperTBDAllSimulationsDoneEventHandler Done;

        #region Class Methods
        /// <summary>
        /// The message watcher must be created on the UI thread, because it is a window that
        /// receives the simulation's progress messages. It is marshalled there when this runs on a
        /// worker thread.
        /// </summary>
        public HelperTBD(string filepath, Control control)
        {
            // Error checking
            if( !helperTBD.open(filepath) )
            {
                throw new Exception(RM.GetString("Error_TBDFileDoesNotExist"));
            }

            // This class is often run from a BackgroundWorker, which is a separate thread.
            // This part runs the creation on the (correct) UI thread, enabling communication with the controls of the form
            if (control.InvokeRequired)
            {
                control.Invoke(new MethodInvoker(() => { watcher = new WinMessageInterceptor(); }));
            }
            else
            {
                watcher = new WinMessageInterceptor();
            }

            // Assign variables
            filepathField = filepath;
        }

        #region Properties
        public string Filepath
        {
            get { return filepathField; }
        }

        public string TSDFilepath
        {
            get { return TSDFilepathField; }
        }

        public DateTime? SimStartTime
        {
            get { return simStartTimeField; }
        }

        public DateTime? SimEndTime
        {
            get { return simEndTimeField; }
        }

        public string ProgressString
        {
            get
            {
                if (progressStringField == null)
                {
                    return "-";
                }
                return progressStringField;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Removes every condition from every zone while leaving the conditions themselves in the
        /// building. Run this before CreateTM59ICs so that each zone ends up with only its new
        /// condition.
        /// </summary>
        public void UnassignExistingICs()
        {
            // Error checking
            if (helperTBD == null)
            {
                throw new Exception("Trying to run a method on a closed TBD file");
            }

            // If there's no ICs to unassign, return
            if (helperTBD.Building.GetIC(0) == null)
            {
                return;
            }

            // LOOP ALL ZONES
            int zoneCount = 0;
            zone theZone = null;
            InternalCondition aIC = null;
            while ((theZone = helperTBD.Building.GetZone(zoneCount)) != null)
            {
                // LOOP ALL THIS ZONES ICs
                aIC = null;
                // Unassigning shifts the next condition down to index 0, so reading index 0 again
                // drains the zone. This stops when GetIC(0) returns null.
                while ((aIC = theZone.GetIC(0)) != null)
                {
                    // Unassign the IC
                    theZone.AssignIC(aIC, false);
                }
                // Increment the zone counter
                zoneCount++;
            }
        }

        /// <summary>
        /// Adds and assigns one new condition per zone, built from the data in
        /// MainTBD.ZoneDataDict. Zones with no entry there are left without any condition.
        /// </summary>
        public void CreateTM59ICs()
        {
            // Error Checking
            if (helperTBD == null)
            {
                throw new Exception("Trying to run a method on a closed TBD file");
            }

            // Put all daytypes into a list
            List<dayType> allDayTypes = new List<dayType>();
            int maxDayTypes = helperTBD.Building.GetCalendar().GetDayTypeCount();
            // Day types are read from index 1 up to the count, inclusive.
            for (int i = 1; i <= maxDayTypes; i++)
            {
                allDayTypes.Add(helperTBD.Building.GetCalendar().get_dayTypes(i));
            }

            // Loop all zones
            zone thisZone = null;
            ZoneData thisZoneData = null;
            int iter = 0;
            while ((thisZone = helperTBD.Building.GetZone(iter)) != null)
            {
                // Error Checking
                if (!MainTBD.ZoneDataDict.ContainsKey(thisZone.GUID))
                {
                    iter++;
                    continue;
                }

                // Get the name of the zone
                thisZoneData = MainTBD.ZoneDataDict[thisZone.GUID];

                // Create the Internal Condition
                InternalCondition newIC = helperTBD.Building.AddIC(null);
                newIC.name = $"TM59 - {thisZoneData.ZoneName}";
                newIC.includeSolarInMRT = 1;

                // Assign it to all day types
                foreach (dayType theDayType in allDayTypes)
                {
                    newIC.SetDayType(theDayType, true);
                }

                // Get the profile objects
                InternalGain gainObject = newIC.GetInternalGain();
                profile infProf = gainObject.GetProfile(7);
                profile ventProf = gainObject.GetProfile(8);
                profile lightProf = gainObject.GetProfile(9);
                profile peopleProfSensi = gainObject.GetProfile(10);
                profile peopleProfLatent = gainObject.GetProfile(11);
                profile equipProf = gainObject.GetProfile(12);

                // Set the profile data
                infProf.type = ProfileTypes.ticValueProfile;
                infProf.value = (float) thisZoneData.Infiltration;
                setProfileData(ventProf, thisZoneData.VentSchedule.ObtainProfile, (float)thisZoneData.Ventilation, 0);
                setProfileData(lightProf, thisZoneData.LightingSchedule.ObtainProfile, (float)thisZoneData.LightingLoad, 0);
                // People gains are a fixed 75 (sensible) and 55 (latent) spread over the floor
                // area. For example, on 20 m² the factors are 3.75 and 2.75. A zero floor area
                // gives an infinite factor here.
                setProfileData(peopleProfSensi, thisZoneData.OccupancyProfile.ObtainProfile, 75f / thisZoneData.FloorArea, 0);
                setProfileData(peopleProfLatent, thisZoneData.OccupancyProfile.ObtainProfile, 55f / thisZoneData.FloorArea, 0);
                // Equipment uses a factor of 1, and pipework loss per area is added to every hour.
                // For example, a 40 W loss on 20 m² adds 2 to each of the 24 values.
                setProfileData(equipProf, thisZoneData.EquipmentProfileArrayPerFloorArea, 1,
                    (float)(thisZoneData.PipeWorkHeatLoss / thisZoneData.FloorArea));

                // Get the thermostat object
                Thermostat thermo = newIC.GetThermostat();
                profile heatThermProf = null;
                profile coolThermProf = null;
                heatThermProf = thermo.GetProfile(2);
                setProfileData(heatThermProf, thisZoneData.HeatingTheromstat.ObtainProfile, 1, 0);
                coolThermProf = thermo.GetProfile(1);
                setProfileData(coolThermProf, thisZoneData.CoolingThermostat.ObtainProfile, 1, 0);

                // Apply the IC 
                thisZone.AssignIC(newIC, true);

                // Increment
                iter++;
            }
        }

        /// <summary>
        /// Points glazed elements at blindless copies, matched by construction name. Ghost elements
        /// are skipped. A non-ghost element with no construction stops the whole pass with an
        /// exception.
        /// </summary>
        public void RemoveBlinds()
        {
            // Error Checking
            if (helperTBD == null)
            {
                throw new Exception(RM.GetString("Error_TBDClosed"));
            }

            // Get a list of all new constructions
            Dictionary<string, Construction> dictAllConstructionsToChange = createBlindlessConstructions();

            // No constructions to be changed, so we can close
            if (dictAllConstructionsToChange.Count == 0)
            {
                return;
            }

            // Change the constructions
            int iter = 0;
            buildingElement thisBE = null;
            Construction existingCons = null;
            Construction newCons = null;
            while ((thisBE = helperTBD.Building.GetBuildingElement(iter)) != null)
            {
                // Skip ghost elements
                if (thisBE.ghost)
                {
                    iter++;
                    continue;
                }

                // Get the existing construction applied
                existingCons = thisBE.GetConstruction();
                if (existingCons == null)
                {
                    throw new Exception(RM.FmtStr("Error_NoConstructionApplied", thisBE.name));
                }

                // If there are a different construction type, remove it
                if (dictAllConstructionsToChange.ContainsKey(existingCons.name))
                {
                    thisBE.AssignConstruction(dictAllConstructionsToChange[existingCons.name]);
                }

                iter++;
            }
        }

        /// <summary>
        /// Loops every construction in the TBD file and creates a replacement construction of every construction that
        ///  has blinds. That new construction is assigned to a dictionary with the key being the old construction name
        ///  (these cannot be duplicated) and the value being the new TBD construction with no blinds.
        /// </summary>
        /// <returns> A list of constructions where the new construction is a duplicate of the old, except for the existence of any blinds </returns>
        private Dictionary<string, Construction> createBlindlessConstructions()
        {
            Dictionary<string, Construction> dictAllConstructionsToChange = new Dictionary<string, Construction>();

            Construction cons = null;
            material consMatl = null;
            int iter = 0;
            while ((cons = helperTBD.Building.GetConstruction(iter)) != null)
            {
                // Skip opaque constructions
                if (cons.type == ConstructionTypes.tcdOpaqueConstruction)
                {
                    iter++;
                    continue;
                }

                // Check for an internal blind
                if (cons.internalBlind)
                {
                    // Create the new transparent, blindless construction
                    int matlC;
                    Construction newBlindlessConsInt = createTransparentConstruction(cons.name);
                    for (matlC = 3; (consMatl = cons.get_materials(matlC)) != null; matlC++)
                    {
                        newBlindlessConsInt.AddMaterial().DuplicateMaterial(consMatl);
                    }
                    try
                    {
                        dictAllConstructionsToChange.Add(key: cons.name, value: newBlindlessConsInt);
                    }
                    catch (Exception ex)
                    {
                        throw new Exception(RM.GetString("Error_2Constructions1Name"));
                    }
                }

                // Check for an external blind
                if (cons.externalBlind)
                {
                    // Check how many materials are in this construction
                    int matlC;
                    // On exit, matlC is one past the last material. For example, with 5 materials
                    // matlC is 6, and the copy loop below takes materials 1 to 3.
                    for (matlC = 1; cons.get_materials(matlC) != null; matlC++) { }
                    
                    // Create the new transparent, blindless construction
                    Construction newBlindlessConsExt = createTransparentConstruction(cons.name);
                    for (int i = 1; i < matlC - 2; i++)
                    {
                        newBlindlessConsExt.AddMaterial();
                        newBlindlessConsExt.get_materials(i).DuplicateMaterial(cons.get_materials(i));
                    }
                    try
                    {
                        dictAllConstructionsToChange.Add(key: cons.name, value: newBlindlessConsExt);
                    }
                    catch (Exception ex)
                    {
                        throw new Exception(RM.GetString("Error_2Constructions1Name"));
                    }
                }

                // Increment
                iter++;
            }

            // Throw if there are no constructions found
            if (iter == 0)
            {
                throw new Exception(RM.GetString("Error_NoConstructions"));
            }
            return dictAllConstructionsToChange;
        }

        private Construction createTransparentConstruction(string existingConstructionName)
        {
            Construction toReturn = helperTBD.Building.AddConstruction(null);
            toReturn.name = RM.FmtStr("helperTBD_BlindsRemoved", existingConstructionName);
            toReturn.type = ConstructionTypes.tcdTransparentConstruction;
            return toReturn;
        }

        /// <summary>
        /// Adds the chosen year as a new weather year; nothing that already exists is replaced. The
        /// location must lie within 0.15 degrees of the existing year in both latitude and
        /// longitude. If the building has no year yet, there is no check.
        /// </summary>
        public void changeWeatherData(GALDAVIA.WeatherYear galdaviaWeatherYear)
        {
            // Error Checking
            if (helperTBD == null)
            {
                throw new Exception("Trying to run a method on a closed TBD file");
            }

            // Fairly straight forward
            if (helperTBD.Building.GetWeatherYear() != null)
            {
                double latDiff = Math.Abs(helperTBD.Building.GetWeatherYear().latitude - galdaviaWeatherYear.latitude);
                double lngDiff = Math.Abs(helperTBD.Building.GetWeatherYear().longitude - galdaviaWeatherYear.longitude);
                // Check that the lat/lng are within a tolerance of the galdavia
                if (latDiff > 0.15 || lngDiff > 0.15)
                {
                    throw new Exception(RM.GetString("Error_SelectedWeatherDiffLatLong"));
                }
            }
            TBD.WeatherYear addedWeather = helperTBD.Building.AddWeatherYear();
            addedWeather.name = galdaviaWeatherYear.name;
            addedWeather.description = galdaviaWeatherYear.description;
            addedWeather.altitude = galdaviaWeatherYear.altitude;
            addedWeather.groundTemperature = galdaviaWeatherYear.groundTemperature;
            addedWeather.year = galdaviaWeatherYear.year;
            addedWeather.latitude = galdaviaWeatherYear.latitude;
            addedWeather.longitude = galdaviaWeatherYear.longitude;
            addedWeather.timeZone = galdaviaWeatherYear.timeZone;

            // Annual parameters are arrays of data on galdavia magnitude and timing related to the month of the year (e.g. snow depth)
            Array annualParamArray = null;
            // Annual parameters 0 to 6 are copied across one by one.
            for (int i = 0; i < 7; i++)
            {
                annualParamArray = (Array)galdaviaWeatherYear.GetAnnualParameter(i);
                addedWeather.SetAnnualParameter(annualParamArray, i);
            }
        }

        /// <summary>
        /// Saves the existing TBD file
        /// </summary>
        public void Save()
        {
            helperTBD.save();
        }

        /// <summary>
        /// Releases the TBD file. Ensures that the TBD file is not being used, since unmanaged code has a habit of keeping files open
        /// </summary>
        public void Close()
        {
            if (helperTBD != null)
            {
                EDSL.Controls.FileAccess.ClearCOMObject(helperTBD);
                helperTBD = null;
            }
        }

        /// <summary>
        /// Simulates the existing TBD file. Uses messages to get updates on status of the simulationAPI and listens with the watcher object
        /// </summary>
        public void Simulate()
        {
            // Generate a name for the TSD file
            TSDFilepathField = Path.ChangeExtension(filepathField, ".tsd");
            // Listen for progress messages from the simulation.
            watcher.WindowMessageReceived += watcher_WindowMessageReceived;

            // For some reason there are 9 arguments required in the parameter list
            //  and 3 of them have documentation that says I shouldn't give them an argument...?
            // Whatever, just follows the documentation regardless of whether I think it should be necessary
            helperTBD.simulate(1, 365, 0, 1, 0, 0, TSDFilepathField, 1, (int)watcher.Handle);

            // Increment simulation number
            DataStorage.simulationNumber++;    // There may be multiple TBDHelpers being created in parallel. Hopefully doing this counter during the watching method prevents skipping a number
        }

        /// <summary>
        /// Copies the TBD file to another location and attempts to repeat if the copy fails. (Such as when a user has the preview TBD file open during copying)
        /// </summary>
        /// <param name="copyPath"> The path to copy the TM59 file to </param>
        public void copyTBD(string copyPath)
        {
            bool retry = true;
            int i = 0;
            while (retry)
            {
                try
                {
                    File.Copy(filepathField, copyPath, true);
                    retry = false;
                }
                catch (Exception ex)
                {
                    i++;
                    if (i > 4)
                    {
                        throw new Exception(RM.GetString("CopyFileError"));
                    }
                    Thread.Sleep(1000);
                }
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Sets the data of a profile object based upon a provided array, factor, and how much to add to each value
        /// </summary>
        /// <param name="prof"> The profile object </param>
        /// <param name="tm59ProfData"> The data </param>
        /// <param name="factor"> The factor </param>
        /// <param name="addGainEachHour"> Any data to add to the profile's data </param>
        private void setProfileData(profile prof, float[] tm59ProfData, float factor, float addGainEachHour)
        {
            prof.type = ProfileTypes.ticHourlyProfile;
            prof.factor = factor;
            for (int i = 1; i <= 24; i++)
            {
                prof[i] = (float)(tm59ProfData[i - 1] + addGainEachHour);
            }
        }

        /// <summary>
        /// A method that responds to messages sent by the simulationAPI. Is used to update progress on the progressbar
        /// </summary>
        /// <param name="m"> The Windows Message </param>
        private void watcher_WindowMessageReceived(Message m)
        {
            // Windows Messages from the API are of the type "wmu_Progress"
            if (m.Msg != 1025)
            {
                return;
            }

            // Switch based on the words included in the wParam. The wParam is a single word that denotes the type of event that has happened, whereas the lParam contains data about the event (such as percentage complete)
            // Most of the options are an exercise in updating the progress string displayed to the user
            switch ((int) m.WParam)
            {
                case 0:     // Start
                    simStartTimeField = DateTime.Now;
                    break;
                case 2:     // Continue preconditioning
                    progressStringField = RM.FmtStr("UI_Update_Preconditioning", m.LParam.ToString());
                    break;
                case 3:     // Continue simulating
                    progressStringField = RM.FmtStr("UI_Update_Simulating", m.LParam.ToString());
                    break;
                case 13:    // Start HDD
                    progressStringField = RM.GetString("UI_Update_HDD");
                    break;
                case 14:    // Start CDD
                    progressStringField = RM.GetString("UI_Update_CDD");
                    break;
                // End and Error both close the file and chain on to the next simulation. Once
                // these run, this helper cannot be edited or saved any more.
                case 5:     // End
                    simEndTimeField = DateTime.Now;
                    progressStringField = RM.GetString("UI_Update_Complete");
                    // Clear the API so that the file doesn't remain open in the background
                    Close();
                    // Simulate the next TBD file in the simulateList
                    triggerNextSimulation();
                    break;
                case 11:    // Error
                    progressStringField = RM.GetString("UI_Update_Error");
                    // Add self to failed simulation list
                    DataStorage.anySimError = true;
                    DataStorage.failedSimList.Add(this);
                    // Clear the API so that the file doesn't remain open in the background
                    Close();
                    // Simulate the next TBD file in the simulateList
                    triggerNextSimulation();
                    break;
                case 1:     // Prepare input
                case 4:     // Prepare output
                case 12:    // Combine output
                    return;
                default:
                    // No progress update for other messages
                    return;
            }
            // Invoke the delegate to update the listview based on the progress info
            ProgressChanged();
        }
        #endregion

        #region Simulation Methods      // Methods developed for use while asynchronously simulating multiple TBD files
        /// <summary>
        /// Called at the end of each simulation, completed or otherwise. Initates the next simulation in the queue and, if all sims are done, ends the process (raising Done)
        /// </summary>
        private void triggerNextSimulation()
        {
            // Increment the simsNum
            DataStorage.simulationsComplete++;  // This is kept in a seperate number from simulationNumber because I want to see the "25 out of 25" bit while the last few simulations are still ongoing

            // Simulate new TBD if it exists
            if (DataStorage.simulationNumber < DataStorage.simulateList.Count)
            {
                DataStorage.simulateList[DataStorage.simulationNumber].Simulate();
            }
            
            // If all done, end
            if (DataStorage.simulationsComplete >= DataStorage.simulateList.Count)
            {
                Done();
            }
        }
        #endregion

        #region Non-essential Methods       // Methods that are used to get quick values from the TBD file
        /// <summary>
        /// Returns the name of the weather year applied to the TBD file
        /// </summary>
        public string WeatherName
        {
            get { return helperTBD.Building.GetWeatherYear().name; }
        }

        /// <summary>
        /// Returns the value of the type requested from the weather year applied to a TBD file
        /// </summary>
        /// <param name="day"> The day of the year (1 - 365) </param>
        /// <param name="hour"> The hour of the day (1 - 24) </param>
        /// <param name="type"> The data type of the data requested </param>
        /// <returns></returns>
        public double getWeatherDataValue(int day, int hour, int type)
        {
            // Get the weather day
            TBD.WeatherDay wd = helperTBD.Building.GetWeatherYear().weatherDays(day);
            double toReturn = 0;

            // Get the requested value
            switch (type)
            {
                case 0:
                    toReturn = wd[hour];
                    break;
                case 1:
                    toReturn = wd.get_diffuseRadiation(hour);
                    break;
                case 2:
                    toReturn = wd.get_cloudCover(hour);
                    break;
                case 3:
                    toReturn = wd.get_dryBulb(hour);
                    break;
                case 4:
                    toReturn = wd.get_humidity(hour);
                    break;
                case 5:
                    toReturn = wd.get_windSpeed(hour);
                    break;
                case 6:
                    toReturn = wd.get_windDirection(hour);
                    break;
                default:
                    throw new Exception("An unexpected type was passed to the getWeatherDataValueMethod");
            }
            return toReturn;
        }
        #endregion

        #endregion
    }
}
