/*
 * Reads a plant-simulation document through its COM interface and turns it into values for a
 * baseline spreadsheet. TPDImport must succeed first, because it opens the document read-only and
 * caches its energy centre, which every later query uses. getDHWcircuit then finds the domestic
 * hot water circuits, and the public getters sum tank, pump, boiler and demand results over those
 * circuits. getBaselineHVAC separately runs clsDataGrabber over the same document, sorts its
 * systems and plant into lists, works out the primary, secondary and no-cooling baseline types,
 * and adds SpreadsheetEntry objects to the controller's entBLASHVAC and entBLWSHVAC collections.
 * close releases the COM document.
 */
using System;
using System.Collections.Generic;
using AlveVex;
using System.Windows.Forms;
using TPD;
using EDSL.Controls;
using System.IO;

namespace LEEDSpreadsheetTool
{
    public class TPDImporter
    {
        /// <summary>
        /// Arguments passed to GetResultsData: result type, component and result index. The index
        /// constant is also the position read from the array that comes back.
        /// </summary>
        private const int pumpPowerResult = 4;
        private const int pumpPowerComponent = 1;
        private const int pumpPowerResultIndex = 1;

        private const int boilerPowerResult = 5;
        private const int boilerPowerComponent = 1;
        private const int boilerPowerResultIndex = 1;

        /// <summary>
        /// Boiler output and efficiency queries share the component and index values declared on
        /// the lines below.
        /// </summary>
        private const int boilerEfficiencyResult = 4;
        private const int boilerOptResult = 5;
        private const int boilerOptComponent = 1;
        private const int boilerOptResultIndex = 1;

        private string filePath;
        private TPDDoc tpdDoc;
        private EnergyCentre energyCentre;
        /// <summary>
        /// Set only by getDHWcircuit, so each getter returns zero or an empty result while it is
        /// null. Each inner list is one connected circuit of COM components.
        /// </summary>
        private List<List<object>> hotWaterCircuits;

        /// <summary>
        /// Filled by getBaselineHVAC and never cleared, so a second call appends to the entries
        /// already there.
        /// </summary>
        private List<AirSideSystem> airsideSystems = new List<AirSideSystem>();
        private List<Boiler> boilers = new List<Boiler>();
        private List<WSChiller> wschillers = new List<WSChiller>();
        private List<ASHP> ashps = new List<ASHP>();

        /// <summary>
        /// When this equals 1, volumes are scaled to gallons and demand gets its extra factor. Any
        /// other value leaves results as the document reports them.
        /// </summary>
        private int unitType; // units converted here as little as possible

        /// <summary>
        /// Written by PrimSecBLTypes. Zero means no system of that group; a nonzero value is a
        /// baseline system type from 1 to 10.
        /// </summary>
        public int primaryBLtype = 0;
        public int secondaryBLtype = 0;
        public int nocoolBLtype = 0;

        /// <summary>
        /// Receives every spreadsheet entry and supplies the unit system and climate zone used to
        /// choose values.
        /// </summary>
        TasImportController controller;

        /// <summary>
        /// Only stores its arguments. Nothing is opened until TPDImport runs.
        /// </summary>
        public TPDImporter(string fPath, int unitType, TasImportController tic)
        {
            this.filePath = fPath;
            this.unitType = unitType;
            this.controller = tic;
        }
        /// <summary>
        /// Returns false if opening fails for any reason. In that case energyCentre stays unset, so
        /// getDHWcircuit must not be called.
        /// </summary>
        public bool TPDImport()
        {
            // Creating the COM document is wrapped in Retry.RetryAction with the arguments 5 and
            // 100. That call sits outside the try, so a failure there is not turned into false.
            Retry.RetryAction(delegate
            {
                tpdDoc = new TPDDocClass();
            }, 5, 100);

            try
            {
                tpdDoc.OpenReadOnly(filePath);
                energyCentre = tpdDoc.EnergyCentre;


                return true;
            }
            catch
            {
                return false;
            }
        }
        /// <summary>
        /// Safe to call before TPDImport has run: a null document is skipped. tpdDoc is not reset
        /// afterwards, so the object must not be used once closed.
        /// </summary>
        public void close()
        {
            if(tpdDoc!=null)
            { 
                EDSL.Controls.FileAccess.ClearCOMObject(tpdDoc);
            }
        }
        /// <summary>
        /// Plant rooms and their components are numbered from 1. Each loop stops at the first index
        /// that returns null, so a gap in the numbering ends the scan early.
        /// </summary>
        public void getDHWcircuit()
        {
            int i = 1;
            PlantRoom plantRoom = null;
            hotWaterCircuits = new List<List<object>>();

            while ((plantRoom = energyCentre.GetPlantRoom(i)) != null)
            {
                for (int j = 1; plantRoom.GetComponent(j) != null; j++)
                {
                    // Identify "DHWGroup" type component
                    dynamic component = plantRoom.GetComponent(j);
                    // Any DHWGroup already inside a collected circuit is skipped. Two groups in
                    // one connected network therefore yield one circuit, not two.
                    if (component.GetComponentType() == "DHWGroup")
                    {
                        // Checks if assembly already has been sampled since circuits can lead to multiple storage tanks
                        // Valid circuits will only be included once
                        bool isValidCircuit = true;
                        for (int k = 0; k < hotWaterCircuits.Count; k++)
                        {
                            if (hotWaterCircuits[k].Contains(component))
                            {
                                isValidCircuit = false;
                            }
                        }
                        if (isValidCircuit)
                        {
                            // The whole network reachable from this group becomes one circuit,
                            // including the group itself.
                            List<object> rawCircuit = componentCrawler(component);
                            hotWaterCircuits.Add(rawCircuit);
                        }
                    }
                }
                i++;
            }
        }
        // Returns a list of all components in a system (nonrepeating)
        private List<object> componentCrawler(dynamic component)
        {
            List<object> queue = new List<object>();
            List<object> found = new List<object>();

            queue.Add(component);
            found.Add(component);
            while (queue.Count != 0)
            {
                // Items are taken from the front, which keeps the order breadth-first. RemoveAt(0)
                // shifts the list, which is fine at circuit sizes.
                dynamic next = queue[0];
                queue.RemoveAt(0);

                int inputPortCount = next.GetInputPortCount();
                int outputPortCount = next.GetOutputPortCount();

                // Ports and pipes are numbered from 1 up to their counts, so both loops are
                // inclusive.
                for (int i = 1; i <= outputPortCount; i++)
                {
                    int outputPipeCount = next.GetOutputPipeCount(i);
                    for (int j = 1; j <= outputPipeCount; j++)
                    {
                        dynamic outputComponent = next.GetOutputPipe(i, j).GetDownstreamComponent();
                        if (!found.Contains(outputComponent))
                        {
                            found.Add(outputComponent);
                            queue.Add(outputComponent);
                        }
                    }
                }
                // Upstream links are followed too, so components that only feed into the start,
                // such as boilers on the primary side, are still reached.
                for (int i = 1; i <= inputPortCount; i++)
                {
                    int inputPipeCount = next.GetInputPipeCount(i);
                    for (int j = 1; j <= inputPipeCount; j++)
                    {
                        dynamic inputComponent = next.GetInputPipe(i, j).GetUpstreamComponent();
                        if (!found.Contains(inputComponent))
                        {
                            found.Add(inputComponent);
                            queue.Add(inputComponent);
                        }
                    }
                }
            }
            return found;
        }
        // Returns volume of dhwcircuit in gallons
        public double getStorageVolume()
        {
            double volume = 0;
            if (hotWaterCircuits != null)
            {
                foreach (List<object> circuit in hotWaterCircuits)
                {
                    foreach (dynamic component in circuit)
                    {
                        if (component.GetComponentType() == "Tank")
                        {
                            // Volume is cast to float before scaling, so the sum carries float
                            // precision per tank.
                            if(unitType == 1)
                                volume += (float)component.Volume * 0.264172;
                            else
                                volume += (float)component.Volume;
                        }
                    }
                }
            }
            return volume;
        }
        // Returns storage temperature in celcius
        public double getStorageTemperature()
        {
            double volume = 0;
            double temperature = 0;
            if (hotWaterCircuits != null)
            {
                foreach (List<object> circuit in hotWaterCircuits)
                {
                    foreach (dynamic component in circuit)
                    {
                        if (component.GetComponentType() == "Tank")
                        {
                            // Compares each tank volume, in the same units as the stored value,
                            // with the largest so far; the temperature of the tank that wins this
                            // comparison is returned.
                            if (volume < (unitType == 1 ? (float)component.Volume * 0.264172 : (float)component.Volume))
                            {
                                if (unitType == 1)
                                    volume = (float)component.Volume * 0.264172;
                                else
                                    volume = (float)component.Volume;
                                // Only the winning tank's set point is kept. The running volume
                                // here is just for comparison and is not returned.
                                temperature = component.SetPoint.Value;
                            }
                        }
                    }
                }
            }
            return temperature;
        }
        // Returns the number of pumps in the DHW circuit
        public int getPumpCount()
        {
            int count = 0;
            if (hotWaterCircuits != null)
            {
                foreach (List<object> circuit in hotWaterCircuits)
                {
                    foreach (dynamic component in circuit)
                    {
                        if (component.GetComponentType() == "Pump")
                        {
                            count++;
                        }
                    }
                }
            }
            return count;
        }
        // Returns the total power of the DHW circuit pumps in kW
        public float getPumpPower()
        {
            float power = 0;
            if (hotWaterCircuits != null)
            {
                foreach (List<object> circuit in hotWaterCircuits)
                {
                    foreach (dynamic component in circuit)
                    {
                        if (component.GetComponentType() == "Pump")
                        {
                            Array results = component.GetResultsData(tpdResultsPeriod.tpdResultsPeriodAnnual, tpdCombinerType.tpdCombinerTypeMax, pumpPowerResult, pumpPowerComponent, pumpPowerResultIndex);
                            // GetValue reads position pumpPowerResultIndex of the returned array,
                            // which is also the index argument sent in the query.
                            power += (float)results.GetValue(pumpPowerResultIndex) / 1000;
                        }
                    }
                }
            }
            return power;
        }

        // Returns the total input rating of the hot water boilers in kW
        public float getInputRating()
        {
            float inputPower = 0;
            if (hotWaterCircuits != null)
            {
                foreach (List<object> circuit in hotWaterCircuits)
                {
                    foreach (dynamic component in circuit)
                    {
                        if (component.GetComponentType() == "MultiBoiler")
                        {
                            Array results = component.GetResultsData(tpdResultsPeriod.tpdResultsPeriodAnnual, tpdCombinerType.tpdCombinerTypeMax, boilerPowerResult, boilerPowerComponent, boilerPowerResultIndex);
                            inputPower += (float)results.GetValue(boilerPowerResultIndex)/ 1000;
                        }
                    }
                }
            }
            return inputPower;
        }

        /// <summary>
        /// Sums annual result 4 into inputPower and annual result 5 into outputPower over all
        /// MultiBoilers, then returns inputPower / outputPower. For sums of 1800 and 2000 that
        /// gives 0.9. If either sum is zero, the result is 0.
        /// </summary>
        public float getDHWBoilerEfficiency()
        {
            float inputPower = 0;
            float outputPower = 0;
            float cumEfficiency = 0;
            if (hotWaterCircuits != null)
            {
                foreach (List<object> circuit in hotWaterCircuits)
                {
                    foreach (dynamic component in circuit)
                    {
                        if (component.GetComponentType() == "MultiBoiler")
                        {
                            Array opt = component.GetResultsData(tpdResultsPeriod.tpdResultsPeriodAnnual, tpdCombinerType.tpdCombinerTypeSum, boilerOptResult, boilerOptComponent, boilerOptResultIndex);
                            Array eff = component.GetResultsData(tpdResultsPeriod.tpdResultsPeriodAnnual, tpdCombinerType.tpdCombinerTypeSum, boilerEfficiencyResult, boilerOptComponent, boilerOptResultIndex);
                            // boilerPowerResultIndex is used to read both arrays. It has the same
                            // value as boilerOptResultIndex, which the queries were made with.
                            outputPower += (float)opt.GetValue(boilerPowerResultIndex); 
                            inputPower += (float)eff.GetValue(boilerPowerResultIndex);
                        }
                    }
                }
            }
            if(outputPower!=0&&inputPower!=0)
                cumEfficiency = inputPower / outputPower;
            return cumEfficiency;
        }

        // Returns the peak hot water demand in kW. ASHRAE uses 50 C or 122 F as the reference point for s hot water temp
        public float getPeakHotWaterDemand()
        {
            // Despite its name, tDelta holds the 4.186 divisor, not a temperature difference. The
            // 50 in the formulas below serves as the difference.
            float tDelta = (float)4.186; //watts per kg C
            float demand = 0;
            if (hotWaterCircuits != null)
            {
                foreach (List<object> circuit in hotWaterCircuits)
                {
                    foreach (dynamic component in circuit)
                    {

                        if (component.GetComponentType() == "DHWGroup")
                        {
                            // Calculating the total demand load in kW. Deltat * flowrate = kW load
                            Array results = component.GetResultsData(tpdResultsPeriod.tpdResultsPeriodAnnual, tpdCombinerType.tpdCombinerTypeMax, 4, 1, 1);
                            if (unitType == 1)
                            {
                                demand += ((float)results.GetValue(1) / tDelta) / 50 * 13.198f;
                            }
                            else
                            {
                                demand += ((float)results.GetValue(1) / tDelta) / 50;
                            }
                        }
                    }
                }
            }
            return demand;
        }

        // Returns a dictionary of all zones with their DHW schedule in 
        public Dictionary<string, double> getHotWaterSchedule(List<string> zones)
        {
            Dictionary<string, double> zoneSchedule = new Dictionary<string, double>();
            if (hotWaterCircuits != null)
            {
                foreach (List<object> circuit in hotWaterCircuits)
                {
                    foreach (dynamic component in circuit)
                    {
                        if (component.GetComponentType() == "DHWGroup")
                        {
                            Array cumDemand = component.GetResultsData(tpdResultsPeriod.tpdResultsPeriodAnnual, tpdCombinerType.tpdCombinerTypeMax, 4, 1, 1);
                            Array hours = component.GetResultsData(tpdResultsPeriod.tpdResultsPeriodAnnual, tpdCombinerType.tpdCombinerTypeAve, 4, 1, 1);

                            // utilization is (annual average / annual peak) * 8760. An average of
                            // 2.5 against a peak of 10 gives 2190. Every zone in one group gets
                            // the same value.
                            double peak = (float)cumDemand.GetValue(1);
                            double utilization = ((float)hours.GetValue(1) / peak) * 365 * 24;

                            // Sub-components are numbered from 1. Only those whose type is not
                            // "LoadComponent" are read, and the first zone load of each is taken.
                            for (int i = 1; i <= component.GetComponentCount(); i++)
                            {
                                var component1 = component.GetComponent(i);
                                if (!(component1.GetComponentType() == "LoadComponent"))
                                {
                                    ZoneLoad zoneLoad = component1.GetZoneLoad(1);
                                    // Dictionary.Add throws if the same GUID turns up twice, for
                                    // example from two groups serving one zone.
                                    zoneSchedule.Add(zoneLoad.GUID, utilization);
                                }
                            }
                        }
                    }
                }
            }
            // Checks if there are any zones with no correspoding zone load
            foreach (string zone in zones)
            {
                if (!zoneSchedule.ContainsKey(zone))
                {
                    zoneSchedule.Add(zone, 0);
                }
            }
            return zoneSchedule;
        }

        /// <summary>
        /// True when only one baseline group is present. This holds only after getBaselineHVAC has
        /// run, since both fields start at 0.
        /// </summary>
        public bool SingleBaselineType()
        {
            if (secondaryBLtype > 0)
                return false;
            if (nocoolBLtype > 0)
                return false;
            return true;
        }

        /// <summary>
        /// Sorts baseline types into three groups: 1 to 4 are secondary, 5 to 8 are primary, and 9
        /// and 10 are no-cooling. If several systems share a group, the last one wins. An empty
        /// primary is then filled from secondary, and failing that from no-cooling. For types 3 and
        /// 9, primary becomes 3, secondary 0, and no-cooling stays 9.
        /// </summary>
        private void PrimSecBLTypes()
        {
            // go through airside systems to determine the baseline types
            foreach (AirSideSystem aSys in airsideSystems)
            {
                if (aSys.BLSystemType >= 1 && aSys.BLSystemType <= 10)
                {
                    if (aSys.BLSystemType < 5)
                        secondaryBLtype = aSys.BLSystemType;
                    else if (aSys.BLSystemType < 9)
                        primaryBLtype = aSys.BLSystemType;
                    else if (aSys.BLSystemType < 11)
                        nocoolBLtype = aSys.BLSystemType;
                }
            }
            // This promotion must run before the one below, so secondary is preferred over
            // no-cooling. Only one value moves, so a promoted secondary leaves no-cooling in
            // place.
            if (primaryBLtype == 0)
            {
                primaryBLtype = secondaryBLtype;
                secondaryBLtype = 0;
            }
            if (primaryBLtype == 0)
            {
                primaryBLtype = nocoolBLtype;
                nocoolBLtype = 0;
            }
        }

        /// <summary>
        /// The order matters. Import, then calculate, then build the system and plant lists, then
        /// PrimSecBLTypes sets the type fields that PrepareASBLdata reads, and only then are
        /// entries generated. On an import failure the user sees a message box and nothing is added
        /// to the controller.
        /// </summary>
        public bool getBaselineHVAC()
        {
            // Returns true upon success. 
            // Returns false if importing fails.

            clsDataGrabber clsDG = new clsDataGrabber();

            clsDG.SetPointer(this.tpdDoc);
            try
            {
                // Only ImportAll is guarded. An exception from CalculateAll or later steps reaches
                // the caller.
                clsDG.ImportAll();
            }
            catch (Exception)
            {
                string MsgBoxText = "Failed to import baseline TPD data. Run Baseline Efficiency Tools on "
                    + System.IO.Path.GetFileName(this.filePath) + " and retry.";
                MsgBoxText += "\nEnsure that all Efficiency Tool inputs are valid and that they have been applied to the model.";
                MessageBox.Show(MsgBoxText);
                return false;
            }
            clsDG.CalculateAll();

            // bind the calculation results

            // first the systems
            foreach (clsBaselineSystem bSys in clsDG.Systems)
            {
                clsExchangerInfo exInfo = null;
                // A system is kept only if an exchanger has the same name, and the first such
                // exchanger is used. Systems without one are dropped and add nothing to the
                // totals.
                foreach(clsExchangerInfo ei in clsDG.Exchangers)
                {
                    if(ei.SystemName == bSys.Name)
                    {
                        exInfo = ei;
                        break;
                    }
                }
                if (exInfo != null)
                { 
                    AirSideSystem aSys = new AirSideSystem(bSys, exInfo);
                    airsideSystems.Add(aSys);
                }
            }

            // then the equipment
            foreach (clsPlantEquipment peq in clsDG.PlantEquipment)
            {
                // Plant type 1 is a boiler, 2 a water-side chiller and 3 an air-source heat pump.
                // Any other type is ignored.
                switch (peq.PlantType)
                {
                    case 1: // Boiler
                        Boiler b = new Boiler();
                        b.Area = peq.Area;
                        b.Fuel = peq.Fuel;
                        b.Capacity = peq.HeatingCapacity;
                        b.Efficiency = peq.HeatingEfficiency;
                        b.Name = peq.Name;
                        b.RegsVersion = peq.RegsVersion;

                        boilers.Add(b);
                        break;
                    case 2: // NAH WAH WAH
                        WSChiller wsc = new WSChiller();

                        wsc.Capacity = peq.CoolingCapacity;
                        wsc.Efficiency = peq.CoolingEfficiency;
                        wsc.Name = peq.Name;
                        wsc.RegsVersion = peq.RegsVersion;

                        wschillers.Add(wsc);
                        break;
                    case 3: // NAH HP WAH
                        ASHP ah = new ASHP();
                        ah.CoolCap = peq.CoolingCapacity;
                        ah.CoolEff = peq.CoolingEfficiency;
                        ah.Fuel = peq.Fuel;
                        ah.HeatCap = peq.HeatingCapacity;
                        ah.HeatEff = peq.HeatingEfficiency;
                        ah.Name = peq.Name;
                        ah.RegsVersion = peq.RegsVersion;

                        ashps.Add(ah);
                        break;
                    default:
                        break;
                }
            }

            // sort out the BL types for later
            PrimSecBLTypes();

            // do the work
            PrepareASBLdata();
            // Must come after PrepareASBLdata if entry order matters to the controller, since both
            // add to the controller's collections.
            PrepareWSBLdata();
            
            // tidy up after yourself
            clsDG.ClearAll();
            clsDG = null;

            return true;
        }

        /// <summary>
        /// Only the first item of each plant list is used. Further boilers, chillers or heat pumps
        /// are collected but do not affect the sheet.
        /// </summary>
        private void PrepareWSBLdata()
        {
            if (boilers.Count > 0)
                PrepareBoilerData(boilers[0]);

            if (wschillers.Count > 0)
                PrepareChillerData(wschillers[0]);

            if (ashps.Count > 0)
                PrepareHeatPumpData(ashps[0]);
        }

        /// <summary>
        /// Writes fixed baseline hot water entries. An area above 1393.55 gives two boilers,
        /// otherwise one. Capacity goes through Conversion.W_MBH and is labelled MBH in both unit
        /// systems.
        /// </summary>
        private void PrepareBoilerData(Boiler b)
        {
            string heatingSystemString;
            double heatingSystemTotalCapacity;

            if (b.Area > 1393.55)
            {
                heatingSystemString = "2 equally-sized natural draft hot water boilers";
            }
            else
            {
                heatingSystemString = "1 natural draft hot water boiler";
            }

            // heating system
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 46, heatingSystemString, Conversion.ConversionType.NoConversion, "Number of boilers"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(5, 48, "MBH", Conversion.ConversionType.NoConversion, "Boiler capacity units"));
            heatingSystemTotalCapacity = Conversion.Convert(b.Capacity, Conversion.ConversionType.W_MBH);
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(7, 48, heatingSystemTotalCapacity, Conversion.ConversionType.NoConversion, "Total boiler capacity"));

            controller.entBLWSHVAC.Add(new SpreadsheetEntry(5, 49, "%", Conversion.ConversionType.NoConversion, "Boiler efficiency units"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(7, 49, b.Efficiency, Conversion.ConversionType.NoConversion, "Boiler efficiency value"));

            // The SI branch writes the Celsius equivalents of the IP branch's 180 supply
            // temperature and 50 delta T.
            if (controller.SIunits())
            {
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 50, (float)82.22223, Conversion.ConversionType.NoConversion, "Hot water supply temp"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 51, (float)27.777779, Conversion.ConversionType.NoConversion, "Hot water delta T"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 52, "82.22°C at outdoor temps -6.67°C and below, 65.56°C at outdoor temps 10°C and above, " +
                                    "and ramped linearly between 82.22°C and 65.56°C at outdoor temps between -6.67°C and 10°C",
                                    Conversion.ConversionType.NoConversion, "Hot water supply temp reset parameters"));
            }
            else
            {
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 50, 180, Conversion.ConversionType.NoConversion, "Hot water supply temp"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 51, 50, Conversion.ConversionType.NoConversion, "Hot water delta T"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 52, "180°F at outdoor temps 20°F and below, 150°F at outdoor temps 50°F and above, " +
                                    "and ramped linearly between 180°F and 150°F at outdoor temps between 20°F and 50°F",
                                    Conversion.ConversionType.NoConversion, "Hot water supply temp reset parameters"));
            }
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 53, "Primary only", Conversion.ConversionType.NoConversion, "Hot water pump configuration"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 54, "One pump", Conversion.ConversionType.NoConversion, "Hot water number of pumps"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 55, 19, Conversion.ConversionType.NoConversion, "Hot water pump W/gpm"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 5, 55, "W/gpm", Conversion.ConversionType.NoConversion, "Hot water pump power units"));

            // Rows 58 to 61 inclusive are marked N/A, since this baseline has no secondary heating
            // pump.
            for (int i = 58; i <= 61; i++)
            {
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, i, "N/A", Conversion.ConversionType.NoConversion, "Secondary heating pump - baseline is primary only, not applicable"));
            }
        }

        /// <summary>
        /// Accepts the first heat pump but adds no entries.
        /// </summary>
        private void PrepareHeatPumpData(ASHP h)
        {
            // noop
        }

        /// <summary>
        /// combinedCapacity is Capacity times Conversion.BTUW divided by 12000, and the tiers are
        /// applied to it. Up to 300 gives one screw chiller, below 600 two screw chillers, and from
        /// 600 up centrifugal chillers.
        /// </summary>
        private void PrepareChillerData(WSChiller c)
        {
            double combinedCapacity = c.Capacity * Conversion.BTUW / 12000;

            double numChillers;
            string chillerType = "";

            if (combinedCapacity <= 300)
            {
                chillerType = "1 water-cooled screw chiller";
                numChillers = 1;
            }
            else if (combinedCapacity < 600)
            {
                chillerType = "2 water-cooled screw chillers";
                numChillers = 2;
            }
            else
            {
                // Starting from two, chillers are added until each carries 800 or less. For 2000
                // the share is 1000 with two, then 666.7 with three, so three chillers. A capacity
                // of exactly 600 gives 300 each, so two.
                double chillerCapacity = combinedCapacity / 2;
                numChillers = 2;
                while (chillerCapacity > 800)
                {
                    numChillers += 1;
                    chillerCapacity = combinedCapacity / numChillers;
                }
                chillerType = numChillers + " water-cooled centrifugal chillers";
            }
            // Default values for BL system
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(7, 11, chillerType, Conversion.ConversionType.NoConversion, "Number and type of chillers"));

            if (controller.SIunits())
            {
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(5, 13, "kW", Conversion.ConversionType.NoConversion, "Chiller capacity units"));
                // The SI branch reports capacity as Capacity / 1000 in kW, while the IP branch
                // reports combinedCapacity in tons. Both divide efficiency by 100 and label it
                // COP.
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(7, 13, (c.Capacity / 1000), Conversion.ConversionType.NoConversion, "Total chiller capacity"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(7, 14, c.Efficiency / 100, Conversion.ConversionType.NoConversion, "Chiller full load efficiency"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 16, (float)6.6666665, Conversion.ConversionType.NoConversion, "Chilled water supply temp"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 17, (float)6.6666665, Conversion.ConversionType.NoConversion, "Chilled water delta T"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 18, "6.67°C at outdoor temps 26.67°C and above, 12.22°C at outdoor temps 15.56°C and below," +
                                                                             "and ramped linearly between 6.67°C and 12.22°C at outdoor temps between 26.67°C and 15.56°C.",
                                                                             Conversion.ConversionType.NoConversion, "Chilled water supply temp reset parameters"));
            }
            else
            {
                // IP value
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(5, 13, "tons", Conversion.ConversionType.NoConversion, "Chiller capacity units"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(7, 13, combinedCapacity, Conversion.ConversionType.NoConversion, "Total chiller capacity"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(7, 14, c.Efficiency / 100, Conversion.ConversionType.NoConversion, "Chiller full load efficiency"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 16, 44, Conversion.ConversionType.NoConversion, "Chilled water supply temp"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 17, 12, Conversion.ConversionType.NoConversion, "Chilled water delta T"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 18, "44°F at outdoor temps 80°F and above, 54°F at outdoor temps 60°F and below," +
                                                                             "and ramped linearly between 44°F and 54°F at outdoor temps between 80°F and 60°F.",
                                                                             Conversion.ConversionType.NoConversion, "Chilled water supply temp reset parameters"));
            }
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(5, 14, "COP", Conversion.ConversionType.NoConversion, "Chiller full load efficiency units"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 19, "Primary/secondary", Conversion.ConversionType.NoConversion, "Chilled water pump configuration"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 20, "One per chiller", Conversion.ConversionType.NoConversion, "Chilled water primary pump configuration"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 23, "Constant Speed - each primary pump interlocked with associated chiller", Conversion.ConversionType.NoConversion, "Chilled water primary pump operation"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 24, "One", Conversion.ConversionType.NoConversion, "Chilled water secondary pump configuration"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 33, "One", Conversion.ConversionType.NoConversion, "Number of cooling towers"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 5, 34, "gpm/HP", Conversion.ConversionType.NoConversion, "Cooling tower fan power units"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 34, 38.2, Conversion.ConversionType.NoConversion, "Cooling tower fan power value"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 35, "Two-speed axial fans", Conversion.ConversionType.NoConversion, "Cooling tower fan setup"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 36, "85°F", Conversion.ConversionType.NoConversion, "Cooling tower leaving temp"));

            if (controller.SIunits())
            {
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 37, (float)5.5555553, Conversion.ConversionType.NoConversion, "Cooling tower delta T"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 38, "Maintain a 21.11°C leaving water temperature where weather permits, floating up to leaving water temperature at design conditions", Conversion.ConversionType.NoConversion, "Cooling tower setpoint reset"));
            }
            else
            {
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 37, 10, Conversion.ConversionType.NoConversion, "Cooling tower delta T"));
                controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 38, "Maintain a 70°F leaving water temperature where weather permits, floating up to leaving water temperature at design conditions", Conversion.ConversionType.NoConversion, "Cooling tower setpoint reset"));
            }

            // One tower pump per chiller, using numChillers from the sizing above.
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 39, numChillers, Conversion.ConversionType.NoConversion, "Number of cooling tower pumps"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 5, 40, "W/gpm", Conversion.ConversionType.NoConversion, "Cooling Tower pump power units"));
            controller.entBLWSHVAC.Add(new SpreadsheetEntry(true, 7, 40, 19, Conversion.ConversionType.NoConversion, "Cooling Tower pump power"));
        }

        /// <summary>
        /// The primary type always goes in column 11, even when it is 0. Secondary and no-cooling
        /// each take the next column only if present, so with primary and no-cooling only,
        /// no-cooling lands in column 12.
        /// </summary>
        private void PrepareASBLdata()
        {
            // now set the baseline systems
            int columnNudge = 0;
            PrepareASBL(primaryBLtype, columnNudge);
            if (secondaryBLtype > 0)
            {
                columnNudge++;
                PrepareASBL(secondaryBLtype, columnNudge);
            }
            if (nocoolBLtype > 0)
            {
                columnNudge++;
                PrepareASBL(nocoolBLtype, columnNudge);
            }
        }

        /// <summary>
        /// Totals every air-side system with exactly this baseline type and writes them into column
        /// 11 + columnNudge. The first constructor argument carries that column, as the hand-built
        /// entry below shows. The kW and °F unit cells in column 6 are added again on every call,
        /// with the same values.
        /// </summary>
        private void PrepareASBL(int BLtype, int columnNudge)
        {
            //first get our sums
            SpreadsheetEntry entry = null;

            // totals
            double coolingCapacity = 0;
            double heatingCapacity = 0;
            double supplyAirflow = 0;
            double freshAir = 0;
            double supplyPower = 0;
            double extractPower = 0;

            // count
            int systemCount = 0; //count

            // AS
            foreach (AirSideSystem aSys in airsideSystems)
            {
                if (aSys.BLSystemType == BLtype)
                {
                    coolingCapacity += aSys.CoolingCapacity;
                    heatingCapacity += aSys.HeatingCapacity;
                    supplyAirflow += aSys.DAF;
                    freshAir += aSys.FAR;
                    supplyPower += aSys.SupplyPower;
                    extractPower += aSys.ExtractPower;
                    systemCount++;
                }
            }

            controller.entBLASHVAC.Add(new SpreadsheetEntry(11 + columnNudge, 11, Misc.BaselineSystemTypeToString(BLtype), Conversion.ConversionType.NoConversion, "system type"));
            controller.entBLASHVAC.Add(new SpreadsheetEntry(11 + columnNudge, 15, systemCount, Conversion.ConversionType.NoConversion, "count"));
            controller.entBLASHVAC.Add(new SpreadsheetEntry(6, 17, "kW", Conversion.ConversionType.NoConversion, "Total cooling capacity - unit"));
            controller.entBLASHVAC.Add(new SpreadsheetEntry(6, 21, "kW", Conversion.ConversionType.NoConversion, "Total heating capacity - unit"));
            // Capacities are divided by 1000 here and written with NoConversion to match the kW
            // units cell. Airflows below use the ls_cfm conversion instead.
            controller.entBLASHVAC.Add(new SpreadsheetEntry(11 + columnNudge, 17, coolingCapacity / 1000, Conversion.ConversionType.NoConversion, "Total cooling capacity"));
            controller.entBLASHVAC.Add(new SpreadsheetEntry(11 + columnNudge, 21, heatingCapacity / 1000, Conversion.ConversionType.NoConversion, "Total heating capacity"));

            // Economiser high-limit shutoff
            string BLhighlimitShutOff = "Not Required";
            // A high-limit value is only set for types 3 to 8. Climate zones not listed keep "Not
            // Required", and so do all other types.
            if (BLtype >= 3 && BLtype <= 8)
            {
                switch (controller.ClimateZone)
                {
                    // for 75 DegF High Limit shutoff
                    case NPOData.ClimateZone.CZ1B:
                    case NPOData.ClimateZone.CZ2B:
                    case NPOData.ClimateZone.CZ3B:
                    case NPOData.ClimateZone.CZ3C:
                    case NPOData.ClimateZone.CZ4B:
                    case NPOData.ClimateZone.CZ4C:
                    case NPOData.ClimateZone.CZ5B:
                    case NPOData.ClimateZone.CZ5C:
                    case NPOData.ClimateZone.CZ6B:
                    case NPOData.ClimateZone.CZ7B:
                    case NPOData.ClimateZone.CZ8:
                        BLhighlimitShutOff = "75";
                        break;
                    // for 70 DegF High Limit shutoff
                    case NPOData.ClimateZone.CZ5A:
                    case NPOData.ClimateZone.CZ6A:
                    case NPOData.ClimateZone.CZ7A:
                        BLhighlimitShutOff = "70";
                        break;
                    default:
                        break;
                }
            }
            controller.entBLASHVAC.Add(new SpreadsheetEntry(6, 28, "°F", Conversion.ConversionType.NoConversion, "Economiser high-limit shutoff - unit"));
            controller.entBLASHVAC.Add(new SpreadsheetEntry(11 + columnNudge, 28, BLhighlimitShutOff, Conversion.ConversionType.NoConversion, "Economiser high-limit shutoff - value"));

            // Built field by field rather than through a constructor. Misc.isVariableFlow picks
            // the fan control text.
            entry = new SpreadsheetEntry();
            entry.description = "fan control";
            if (Misc.isVariableFlow(BLtype))
                entry.setWriteValue("Variable Speed");
            else
                entry.setWriteValue("Constant Volume");
            entry.Row = 24;
            entry.Column = 11 + columnNudge;
            controller.entBLASHVAC.Add(entry);


            controller.entBLASHVAC.Add(new SpreadsheetEntry(11 + columnNudge, 25, supplyAirflow, Conversion.ConversionType.ls_cfm, "supply airflow"));
            controller.entBLASHVAC.Add(new SpreadsheetEntry(11 + columnNudge, 26, freshAir, Conversion.ConversionType.ls_cfm, "fresh air rate"));
            controller.entBLASHVAC.Add(new SpreadsheetEntry(11 + columnNudge, 32, supplyPower, Conversion.ConversionType.NoConversion, "supply power"));
            controller.entBLASHVAC.Add(new SpreadsheetEntry(11 + columnNudge, 33, extractPower, Conversion.ConversionType.NoConversion, "extract power"));


            // A supply air temperature reset is written only for types 5 to 8, which
            // PrimSecBLTypes treats as primary.
            if (BLtype > 4 && BLtype < 9)
                controller.entBLASHVAC.Add(new SpreadsheetEntry(true, 11 + columnNudge, 29, "Supply air temperature reset of 5°F under minimum cooling load conditions", Conversion.ConversionType.NoConversion, "supply temp reset"));
            else
                controller.entBLASHVAC.Add(new SpreadsheetEntry(true, 11 + columnNudge, 29, "Not Required", Conversion.ConversionType.NoConversion, "supply temp reset"));
        }

        /// <summary>
        /// Compares against all three type fields, so the result depends on PrimSecBLTypes having
        /// run. A field left at 0 matches an argument of 0.
        /// </summary>
        public bool IncludesSystemType(int blst)
        {
            if (primaryBLtype == blst)
                return true;
            if (secondaryBLtype == blst)
                return true;
            if (nocoolBLtype == blst)
                return true;
            return false;
        }
        /// <summary>
        /// Inclusive on both ends. It returns true at the first type in rangeLow..rangeHigh that is
        /// present, and false if rangeLow is greater than rangeHigh.
        /// </summary>
        public bool IncludesSystemType(int rangeLow, int rangeHigh)
        {
            for (int i = rangeLow; i <= rangeHigh; i++)
            {
                if (IncludesSystemType(i))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Reads through tpdDoc directly rather than the cached energyCentre, but still needs an
        /// open document.
        /// </summary>
        public WrResultSet GetResultsSet()
        {
            return tpdDoc.EnergyCentre.GetResultSet(tpdResultsPeriod.tpdResultsPeriodAnnual, 0, 1, 0,null);
        }
    }
}
