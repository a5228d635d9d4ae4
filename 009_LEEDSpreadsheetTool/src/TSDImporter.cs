/*
 * Opens a simulation results document read-only and turns its per-zone hourly results into yearly
 * per-zone figures keyed by zone GUID. TSDImport must succeed first, because it opens the document
 * and fills zoneList, which every getter walks. getLightingGains and getEquipmentGains return each
 * zone's peak hourly value and also store sum-over-peak ratios that getEFLHLighting and
 * getEFLHEquipment later return. Those two maps stay empty until the matching gains method has
 * run. getFanActivity counts hours with fan energy, and close releases the document.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace LEEDSpreadsheetTool
{
    class TSDImporter
    {
        #region Fields

        private string filePath;
        private TSD.TSDDocument tsdDoc;
        private TSD.SimulationData simData;

        /// <summary>
        /// Zones in id order from 1; index i in each getter's working arrays refers to zoneList[i].
        /// </summary>
        private List<TSD.ZoneData> zoneList;
        private Dictionary<string, double> eflhLighting;
        private Dictionary<string, double> eflhEquipment;

        #endregion Fields

        #region Methods

        public TSDImporter(string fPath)
        {
            filePath = fPath;
            eflhLighting = new Dictionary<string, double>();
            eflhEquipment = new Dictionary<string, double>();
        }

        /// <summary>
        /// Returns true only when the document opened and at least one zone was read. Any exception
        /// while opening or reading is swallowed and gives false with no message; an empty zone
        /// list gives false with a message naming the file.
        /// </summary>
        public bool TSDImport()
        {
            this.tsdDoc = new TSD.TSDDocument();

            try
            {
                tsdDoc.openReadOnly(filePath);

                simData = tsdDoc.SimulationData;
                initZoneList();

                if (zoneList.Count == 0)
                {
                    MessageBox.Show("Failed to import TSD data from " + Path.GetFileName(filePath) + ". No zone data found.");
                    return false;
                }
                else
                {
                    return true;
                }
            }
            catch
            {
                return false;
            }
        }

        private void initZoneList()
        {
            zoneList = new List<TSD.ZoneData>();
            int id = 1;
            TSD.ZoneData zone = null;

            //keep getting zone data from TSD using zone id
            //until all zone data is obtained
            while ((zone = simData.GetBuildingData().GetZoneData(id)) != null)
            {
                zoneList.Add(zone);
                id++;
            }
        }

        public List<string> getZoneGUIDList()
        {
            List<string> list = new List<string>();

            foreach(TSD.ZoneData zone in zoneList)
            {
                list.Add(zone.zoneGUID);
            }

            return list;
        }

        /// <summary>
        /// Walks 365 days and, for each zone, indices 1 to 24 of the daily lighting-gain array,
        /// adding every value to the zone's sum and keeping its largest. Peaks start at zero, so no
        /// peak is ever below zero. The returned map holds the peaks, and sum divided by peak goes
        /// to eflhLighting: a zone peaking at 10 whose year sums to 25,000 gets 2,500.
        /// </summary>
        public Dictionary<string, double> getLightingGains()
        {
            double[] sums = new double[zoneList.Count];
            double[] maxes = new double[zoneList.Count];

            for(int day=1; day<=365; day++)
            {
                for(int i=0; i<zoneList.Count;i++)
                {
                    if(day == 1)
                    {
                        sums[i] = 0.0;
                    }

                    Array hourly = (Array)zoneList[i].GetDailyZoneResult(day, TSD.ZONERESULT_INDICIES.ZRI_LIGHTGAINS);
                    for(int j=1; j<=24; j++)
                    {
                        // Each element is unboxed as float before widening to double, so the array
                        // must hold floats.
                        double val = (float)hourly.GetValue(j);
                        sums[i] += val;
                        if(val > maxes[i])
                        {
                            maxes[i] = val;
                        }
                    }
                }
            }

            Dictionary<string, double> d = new Dictionary<string, double>();
            for(int i=0; i < zoneList.Count; i++)
            {
                d.Add(zoneList[i].zoneGUID, maxes[i]);
                eflhLighting.Add(zoneList[i].zoneGUID, sums[i] / maxes[i]);
            }

            return d;
        }

        /// <summary>
        /// Same yearly walk as getLightingGains, except that each hour's value is office equipment
        /// gain plus hall equipment gain; for example, 3 and 2 give 5 for that hour.
        /// </summary>
        public Dictionary<string, double> getEquipmentGains()
        {
            double[] max = new double[zoneList.Count];
            double[] sums = new double[zoneList.Count];

            for (int day = 1; day <= 365; day++)
            {
                for (int i = 0; i < zoneList.Count; i++)
                {
                    if (day == 1)
                    {
                        sums[i] = 0.0;
                    }

                    Array gibOfficeHrly = (Array)zoneList[i].GetDailyZoneResult(day, TSD.ZONERESULT_INDICIES.ZRI_GIBGainsOfficeEquip);
                    Array gibHallHrly = (Array)zoneList[i].GetDailyZoneResult(day, TSD.ZONERESULT_INDICIES.ZRI_GIBGainsHallEquip);
                    for (int j = 1; j <= 24; j++)
                    {
                        double gibOffice = (float)gibOfficeHrly.GetValue(j);
                        double gibHall = (float)gibHallHrly.GetValue(j);
                        double val = gibOffice + gibHall;

                        sums[i] += val;
                        if (val > max[i])
                        {
                            max[i] = val;
                        }
                    }
                }
            }

            Dictionary<string, double> d = new Dictionary<string, double>();
            // Recreated on each call, so the stored ratios come from the latest run.
            eflhEquipment = new Dictionary<string, double>();
            for (int i = 0; i < zoneList.Count; i++)
            {
                d.Add(zoneList[i].zoneGUID, max[i]);
                eflhEquipment.Add(zoneList[i].zoneGUID, sums[i] / max[i]);
            }

            return d;
        }

        /// <summary>
        /// Counts, per zone, the hours in the year whose fan energy is not exactly zero; a zone
        /// with fans running every hour gets 365 × 24 = 8760.
        /// </summary>
        public Dictionary<string, int> getFanActivity()
        {
            int[] sums = new int[zoneList.Count];

            for(int day=1; day<=365; day++)
            {
                for(int i=0; i<zoneList.Count; i++)
                {
                    Array hourly = (Array)zoneList[i].GetDailyZoneResult(day, TSD.ZONERESULT_INDICIES.ZRI_FanEnergy);
                    for(int j=1; j<=24; j++)
                    {
                        double val = (float)hourly.GetValue(j);
                        if(val != 0.0)
                        {
                            sums[i]++;
                        }
                    }
                }
            }

            Dictionary<string, int> d = new Dictionary<string, int>();
            for(int i=0; i< zoneList.Count; i++)
            {
                d.Add(zoneList[i].zoneGUID, sums[i]);
            }
            return d;
        }

        public Dictionary<string, double> getEFLHEquipment()
        {
            return eflhEquipment;
        }

        public Dictionary<string, double> getEFLHLighting()
        {
            return eflhLighting;
        }

        /// <summary>
        /// Releases the document opened by TSDImport through ClearCOMObject. The zone objects in
        /// zoneList came from that document, so the getters belong before this call.
        /// </summary>
        public void close()
        {
            EDSL.Controls.FileAccess.ClearCOMObject(tsdDoc);
        }

        #endregion Methods
    }
}
