/*
 * Wraps one native model document. open loads a file and tags it with its T3DType. Zones are read
 * lazily into a GUID-keyed cache, and GetWindowData merges each window into its zone. The
 * daylight, VSC and sunlight-hours calculations all go through run, which executes the body inline
 * or on a background thread. The body's ProgressReport events are followed by Complete, or by
 * Error if it throws. getCopy gives a calculation its own file, and absorbResults brings the
 * copy's lux and window results back by zone name.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;

using DaylightAnalysis.EventArgs;

namespace DaylightAnalysis
{
    /// <summary>
    /// The daylight engine over one TAS3D model: its zones, site, windows, and the daylight, VSC and APSH
    /// calculations, which report through DaylightEvent.
    /// </summary>
    public class T3DDocument
    {
        TAS3D.T3DDocument nativeField;
        T3DType modelTypeField;
        Dictionary<Guid, Zone> zonesField;

        public event EventHandler<DaylightEventArgs> DaylightEvent;

        /// <summary>
        /// A file the native document can't open raises FileNotFoundException instead of returning
        /// a document.
        /// </summary>
        public static T3DDocument open(string filePath, T3DType type)
        {
            T3DDocument doc = new T3DDocument();
            doc.nativeField = new TAS3D.T3DDocument();
            if (!doc.nativeField.Open(filePath))
            {
                throw new FileNotFoundException("Could not open the T3D file.", filePath);
            }
            doc.modelTypeField = type;
            return doc;
        }

        /// <summary>
        /// The result of the save is ignored here, whereas the public Save returns it.
        /// </summary>
        public void close(bool save)
        {
            if (save)
            {
                nativeField.Save();
            }
            nativeField.Close();
        }

        public bool Save()
        {
            return nativeField.Save();
        }

        /// <summary>
        /// A separate document opened from a copy of this one's file, for a calculation of its own. Copies are
        /// named *.t3dWZD in the temporary folder, which the wizard clears after an unclean shutdown.
        /// </summary>
        public T3DDocument getCopy(T3DType type)
        {
            string copyPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() + ".t3dWZD");
            // The fresh GUID name keeps File.Copy, which doesn't overwrite, from colliding with an
            // earlier copy.
            File.Copy(FilePath, copyPath);
            return open(copyPath, type);
        }

        /// <summary>Takes over the results of a copy's zones and windows, matched by name and reference.</summary>
        public void absorbResults(T3DDocument source)
        {
            foreach (Zone sourceZone in source.Zones.Values)
            {
                // Zones are matched through getZone, which returns the first zone with that name;
                // source zones without a match are skipped.
                Zone zone = getZone(sourceZone.Name);
                if (zone == null)
                {
                    continue;
                }
                zone.DaylightResults.mergeLuxResults(sourceZone.DaylightResults);
                // Windows are merged only when the source zone reports window data. addMergeWindow
                // then adds or merges each window into this zone.
                if (sourceZone.hasWindowData)
                {
                    Dictionary<string, Window> windows = zone.Windows;
                    foreach (Window win in sourceZone.Windows.Values)
                    {
                        zone.addMergeWindow(win);
                    }
                }
            }
        }

        public TAS3D.T3DDocument nativeT3DDocument { get { return nativeField; } }

        public TAS3D.Building Building { get { return nativeField.Building; } }

        public string FilePath { get { return nativeField.FilePath; } }

        /// <summary>The model's building name.</summary>
        public string Description { get { return nativeField.Building.name; } }

        public T3DType ModelType { get { return modelTypeField; } }

        public double Latitude { get { return nativeField.Building.latitude; } }

        public double Longitude { get { return nativeField.Building.longitude; } }

        /// <summary>
        /// The coordinates are narrowed to float for the native building and saved to the file at
        /// once.
        /// </summary>
        public void setLatitudeAndLongitudeInT3DFile(double latitude, double longitude)
        {
            nativeField.Building.latitude = (float)latitude;
            nativeField.Building.longitude = (float)longitude;
            nativeField.Save();
        }

        public Dictionary<Guid, Zone> Zones
        {
            get
            {
                // The cache is filled once, on first access, by fetching zones from index 1 until
                // GetZone returns null. Later changes to the model's zones don't reach it, and a
                // duplicate GUID would make Add throw.
                if (zonesField == null)
                {
                    zonesField = new Dictionary<Guid, Zone>();
                    TAS3D.Zone tasZone;
                    int i = 1;
                    while ((tasZone = nativeField.Building.GetZone(i++)) != null)
                    {
                        Zone zone = new Zone(tasZone, this);
                        zonesField.Add(zone.GUID, zone);
                    }
                }
                return zonesField;
            }
        }

        /// <summary>
        /// Linear, case-sensitive search by exact name; returns null when no zone matches.
        /// </summary>
        public Zone getZone(string name)
        {
            foreach (Zone zone in Zones.Values)
            {
                if (zone.Name == name)
                {
                    return zone;
                }
            }
            return null;
        }

        /// <summary>The zone's floor is the zone set it belongs to; null when it has none.</summary>
        public List<string> getFloor(Zone zone)
        {
            // The native zone's zoneSet is tested, and the result is a one-element list holding
            // its name.
            if (zone.nativeZone.zoneSet == null)
            {
                return null;
            }
            return new List<string> { zone.ZoneSet.Name };
        }

        /// <summary>Reads every window of the model into its zone.</summary>
        public void GetWindowData()
        {
            // Each window is built from its reference and handed to the zone given by its
            // ParentZone.
            foreach (string windowRef in nativeField.GetWindowRefs())
            {
                Window win = new Window(this, nativeField, windowRef);
                win.ParentZone.addMergeWindow(win);
            }
        }

        private void raise(DaylightEventType type, double value, string msg)
        {
            // Handlers run on the thread that runs the calculation, which for asynchronous runs is
            // the background thread. UI handlers must therefore marshal back to their own thread.
            if (DaylightEvent != null)
            {
                DaylightEvent(this, new DaylightEventArgs(type, value, msg));
            }
        }

        private void run(bool runAsync, Action calculation)
        {
            // Complete (value 100) is raised only when the body returns normally. An exception in
            // the body becomes an Error event with value 0 and its message instead of propagating.
            ThreadStart body = delegate
            {
                try
                {
                    calculation();
                    raise(DaylightEventType.Complete, 100, "");
                }
                catch (Exception ex)
                {
                    raise(DaylightEventType.Error, 0, ex.Message);
                }
            };
            if (runAsync)
            {
                // A background thread doesn't keep the process alive, so closing the application
                // ends a running calculation.
                new Thread(body) { IsBackground = true }.Start();
            }
            else
            {
                body();
            }
        }

        /// <summary>Runs the daylight calculation for the settings' zones and stores each zone's lux grid.</summary>
        public void startDaylightAnalysis(DaylightCalculationSettings settings, bool runAsync)
        {
            run(runAsync, delegate
            {
                nativeField.DaylightInitCalculation(0, 0, 0, 0);
                nativeField.DaylightCalculationTime(settings.CalculationDate.DayOfYear, settings.CalculationDate.Hour, settings.CalculationDate.Minute);
                nativeField.DaylightSkyCloudiness(settings.SkyClarityField);
                nativeField.DaylightSkyandSun(settings.SunAndSky);
                nativeField.DaylightSkyType(settings.SkyType);
                nativeField.DaylightAccuracy(settings.DaylightAccuracy, 0);
                nativeField.DaylightGrid(settings.DisplayGridSize, settings.AreaMarginFromWalls, settings.WorkingPlaneHeight, settings.BuildingGridAngle);
                foreach (Zone zone in Zones.Values)
                {
                    // Every zone in the model is switched explicitly on or off, so zones missing
                    // from the settings are excluded even if an earlier run included them.
                    nativeField.DaylightIncludeZone(zone.nativeZone, settings.Zones.ContainsKey(zone.GUID) ? 1 : 0);
                }
                if (!nativeField.DaylightCalculation(0))
                {
                    throw new Exception("The daylight calculation failed.");
                }
                int done = 0;
                foreach (Zone zone in settings.Zones.Values)
                {
                    // Each result row holds x, y, z and lux in columns 0 to 3. The columns are
                    // split into four arrays of n points for the LuxGrid, which also takes the
                    // zone's ground lux.
                    double[,] res = nativeField.GetLuxResults(zone.nativeZone);
                    int n = res.GetLength(0);
                    double[] x = new double[n], y = new double[n], z = new double[n], v = new double[n];
                    for (int i = 0; i < n; i++)
                    {
                        x[i] = res[i, 0]; y[i] = res[i, 1]; z[i] = res[i, 2]; v[i] = res[i, 3];
                    }
                    zone.DaylightResults.setLuxResults(settings, new LuxGrid(x, y, z, v, 0, nativeField.GetGroundLux(zone.nativeZone)));
                    // Progress counts finished zones: with 4 zones the reports are 25, 50, 75 and
                    // 100, each carrying the zone's name.
                    raise(DaylightEventType.ProgressReport, 100.0 * ++done / settings.Zones.Count, zone.Name);
                }
            });
        }

        /// <summary>Sets the vertical sky component of every window of the settings' zones.</summary>
        public void DoVSCCalculationAsync(DaylightCalculationSettings settings)
        {
            run(true, delegate
            {
                int done = 0;
                foreach (Zone zone in settings.Zones.Values)
                {
                    foreach (Window win in zone.Windows.Values)
                    {
                        // Each window of each listed zone gets its VSC from the native engine, and
                        // progress is reported per zone.
                        win.VSC = nativeField.DaylightWindowVSC(win.WindowReference);
                    }
                    raise(DaylightEventType.ProgressReport, 100.0 * ++done / settings.Zones.Count, zone.Name);
                }
            });
        }

        /// <summary>
        /// Annual probable sunlight hours of every window of the settings' zones: each hour the weather year counts
        /// as sunny by the test is a potential hour, sunlit when the sun reaches the window then.
        /// </summary>
        public void doAPSHcalcAsync(WeatherYear weatherYear, SunnyTest sunnyTest, DaylightCalculationSettings settings)
        {
            run(true, delegate
            {
                if (weatherYear == null)
                {
                    // The check runs inside the body, so a missing weather year arrives as an
                    // Error event rather than as an exception from this call.
                    throw new ArgumentNullException("weatherYear", "No weather year is set.");
                }
                List<Window> windows = new List<Window>();
                foreach (Zone zone in settings.Zones.Values)
                {
                    windows.AddRange(zone.Windows.Values);
                }
                // The start is a non-leap year, so hours 1 to 8760 cover exactly one year, and
                // each time passed on is the start of its hour.
                DateTime yearStart = new DateTime(2007, 1, 1);
                for (int hour = 1; hour <= 8760; hour++)
                {
                    DateTime time = yearStart.AddHours(hour - 1);
                    // Hours the test doesn't count as sunny are skipped, so setHour is called only
                    // for potential hours.
                    if (!sunnyTest.isSunny(weatherYear.getSolarGlobal(hour), weatherYear.getSolarDiffuse(hour), time, Latitude, Longitude, weatherYear.TimeZone))
                    {
                        continue;
                    }
                    foreach (Window win in windows)
                    {
                        win.APSH.setHour(hour, nativeField.DaylightWindowSunlit(win.WindowReference, time.DayOfYear, time.Hour));
                    }
                    // Progress is reported every 876 hours: hour 876 gives 10 and hour 8760 gives
                    // 100.
                    if (hour % 876 == 0)
                    {
                        raise(DaylightEventType.ProgressReport, hour / 87.6, "");
                    }
                }
            });
        }
    }
}
