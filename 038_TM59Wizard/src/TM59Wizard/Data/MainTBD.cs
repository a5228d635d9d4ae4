/*
 * Holds one open TBD document and its file path as shared static state, and builds zone data,
 * profiles and site coordinates from that document the first time each is read. setTBD swaps in a
 * document and clears every cache, so the next read of ZoneDataDict, ProfilesDict, Latitude or
 * Longitude rebuilds from the new file. AllZonesOutput is only meaningful after ZoneDataDict has
 * been read, because the zone loader is the only code that clears it. closeTBD hands the COM
 * object to a release helper, and copyMainTBD copies the source file with a bounded retry.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using TM59Wizard.Other;
using System.Threading;

namespace TM59Wizard.Data
{
    public static class MainTBD
    {
        /// <summary>
        /// Replaced by setTBD; every lazy loader below reads the building from whichever document
        /// is held here at the moment of the read.
        /// </summary>
        private static TBD.TBDDocument theTBD = new TBD.TBDDocument();

        private static string mainTBDFilePathField = null;

        /// <summary>
        /// Null means not built yet: the property getters treat null as the cue to rebuild, which
        /// is why setTBD resets these fields to null.
        /// </summary>
        private static Dictionary<string, Profiles> profilesDictField = null;

        private static Dictionary<string, ZoneData> zoneDataDictField = null;

        /// <summary>
        /// Both values are filled by the same getLatAndLong call, so reading either property caches
        /// the pair.
        /// </summary>
        private static double? latitudeField = null, longitudeField = null;

        /// <summary>
        /// Starts true and is only set false by getZoneData when it meets a zone whose output flag
        /// is 0.
        /// </summary>
        private static bool allZonesOutputField = true;

        public static Dictionary<string,ZoneData> ZoneDataDict
        {
            get
            {
                if (zoneDataDictField == null)
                    getZoneData();
                return zoneDataDictField;
            }
        }

        public static Dictionary<string,Profiles> ProfilesDict
        {
            get
            {
                if (profilesDictField == null)
                    generateDefaultProfiles();
                return profilesDictField;
            }
        }

        public static string MainTBDFilePath
        {
            get
            {
                return mainTBDFilePathField;
            }
        }

        public static double Latitude
        {
            get
            {
                if (!latitudeField.HasValue)
                    getLatAndLong();
                return latitudeField.Value;
            }
        }

        public static double Longitude
        {
            get
            {
                if (!longitudeField.HasValue)
                    getLatAndLong();
                return longitudeField.Value;
            }
        }
        
        public static bool AllZonesOutput
        {
            get
            {
                return allZonesOutputField;
            }
        }

        public static string ReoGridSavePath
        {
            get
            {
                // Example: for a path of C:\jobs\house.tbd this yields C:\jobs\TM59Runs\house.T59;
                // the replace is case-sensitive and hits every occurrence, so tbdFlat.tbd becomes
                // T59Flat.T59. Before setTBD the path is null and this getter throws.
                string dirPath = Path.GetDirectoryName(mainTBDFilePathField);
                string finalPath = Path.GetFileName(mainTBDFilePathField).Replace("tbd", "T59");
                return Path.Combine(dirPath, "TM59Runs", finalPath);
            }
        }

        /* these methods are used to set the SL data after having found a valid TBD which SL can work on */
        public static bool setTBD(TBD.TBDDocument doc, string filepath)
        {
            theTBD = doc;
            mainTBDFilePathField = filepath;
            // Clearing the caches forces each lazy property to reload from the new document;
            // without it the zones, profiles and coordinates of the previous file would be
            // returned.
            profilesDictField = null;
            zoneDataDictField = null;
            latitudeField = null;
            longitudeField = null;
            // Reset to true because getZoneData can only ever lower this flag, never raise it.
            allZonesOutputField = true;
            // The method has no failing path and always reports true.
            return true;
        }

        /* this method is used to close the TBD, and dispose of the COM object */
        public static void closeTBD()
        {
            // Only the document object is passed on for release; the path and caches are left as
            // they are until the next setTBD.
            EDSL.Controls.FileAccess.ClearCOMObject(theTBD);
        }

        public static void copyMainTBD(string copyPath)
        {
            bool tryCopy = true;
            int count = 0;
            // Any exception from the copy counts as a failed attempt, including a missing source
            // or bad target path, and the original exception is discarded.
            while (tryCopy)
            {
                try
                {
                    System.IO.File.Copy(mainTBDFilePathField, copyPath, true);
                    tryCopy = false;
                }
                catch
                {
                    count++;
                    // Trace: failures one to four each wait one second and retry, the fifth
                    // failure makes count 5 and throws, so at most five attempts and about four
                    // seconds of waiting.
                    if (count > 4) throw new Exception(RM.GetString("CopyFileError"));
                    Thread.Sleep(1000);
                }
            }
        }

        private static void getLatAndLong()
        {
            // The weather year is fetched afresh for the null test and for each coordinate; if
            // none exists both fields stay null and the property read throws.
            if (theTBD.Building.GetWeatherYear() != null)
            {
                latitudeField = theTBD.Building.GetWeatherYear().latitude;
                longitudeField = theTBD.Building.GetWeatherYear().longitude;
            }
            else
                throw new Exception(RM.GetString("Error_NoWeatherDataInSourceTBD"));
        }

        /* This method iterates through the zones in the document and gathers the name, floor area and volume of each
         * non-external output zone, keyed by its GUID; it throws if the document holds no zones  */
        private static void getZoneData()
        {
            // Assigned before the loop, so if the no-zones exception below is thrown, a later
            // ZoneDataDict read finds a non-null empty dictionary and returns it without rerunning
            // this method.
            zoneDataDictField = new Dictionary<string, ZoneData>();

            int zoneCount = 0;
            // Zones are read by index from 0 upward until GetZone returns null, so the loop
            // assumes the indices have no gaps.
            while (theTBD.Building.GetZone(zoneCount) != null)
            {
                // A zone with output 0 is left out of the dictionary and marks the document as not
                // having every zone output.
                if (theTBD.Building.GetZone(zoneCount).output == 0)
                {
                    allZonesOutputField = false;
                    zoneCount++;
                }
                else
                {
                    // Only internal zones are added; external zones are skipped without affecting
                    // AllZonesOutput.
                    if (theTBD.Building.GetZone(zoneCount).external == 0)
                    {
                        string guid = theTBD.Building.GetZone(zoneCount).GUID;
                        // Dictionary.Add throws if two zones share a GUID, which ends the load.
                        zoneDataDictField.Add(guid, new ZoneData(guid, theTBD.Building.GetZone(zoneCount).name, theTBD.Building.GetZone(zoneCount).floorArea, theTBD.Building.GetZone(zoneCount).volume));
                    }
                    zoneCount++; 
                }
                
            }
            // zoneCount counts every zone visited, skipped ones included, so this throws only for
            // a building with no zones at all; a building whose zones are all external or
            // non-output gives an empty dictionary instead.
            if (zoneCount == 0) throw new NullReferenceException("There are no zones in the TBD file, please use a model with zones");
        }

        private static void generateDefaultProfiles()
        {
            // Assigned first, so if any Add below throws on a duplicate name the partly filled
            // dictionary stays in place and later ProfilesDict reads return it as is.
            profilesDictField = new Dictionary<string, Profiles>();
            float[] prof;
            // Each built-in profile holds exactly 24 values, one per hour slot 0 to 23, as the
            // Profiles constructor requires; the localized resource string is both the key and the
            // profile name.
            prof = new float[] { 85f, 85f, 85f, 85f, 85f, 85f, 85f, 85f, 85f, 110f, 110f, 110f, 110f, 110f, 110f, 110f, 110f, 110f, 450f, 450f, 200f, 200f, 110f, 110f };
            profilesDictField.Add(RM.GetString("ProfileName_LivingRoomKitchenGains"), new Profiles(RM.GetString("ProfileName_LivingRoomKitchenGains"), ProfileType.Equipment, prof, false));

            prof = new float[] { 35f, 35f, 35f, 35f, 35f, 35f, 35f, 35f, 35f, 60f, 60f, 60f, 60f, 60f, 60f, 60f, 60f, 60f, 150f, 150f, 150f, 150f, 60f, 60f };
            profilesDictField.Add(RM.GetString("ProfileName_LivingRoomGains"), new Profiles(RM.GetString("ProfileName_LivingRoomGains"), ProfileType.Equipment, prof, false));
            
            prof = new float[] { 50f, 50f, 50f, 50f, 50f, 50f, 50f, 50f, 50f, 50f, 50f, 50f, 50f, 50f, 50f, 50f, 50f, 50f, 300f, 300f, 50f, 50f, 50f, 50f };
            profilesDictField.Add(RM.GetString("ProfileName_KitchenGains"), new Profiles(RM.GetString("ProfileName_KitchenGains"), ProfileType.Equipment, prof, false));

            prof = new float[] { 10f, 10f, 10f, 10f, 10f, 10f, 10f, 10f, 80f, 80f, 80f, 80f, 80f, 80f, 80f, 80f, 80f, 80f, 80f, 80f, 80f, 80f, 80f, 10f };
            profilesDictField.Add(RM.GetString("ProfileName_BedroomGains"), new Profiles(RM.GetString("ProfileName_BedroomGains"), ProfileType.Equipment, prof, false));
            
            prof = new float[] { 1.4f, 1.4f, 1.4f, 1.4f, 1.4f, 1.4f, 1.4f, 1.4f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 1.4f };
            profilesDictField.Add(RM.GetString("ProfileName_StudioOcc"), new Profiles(RM.GetString("ProfileName_StudioOcc"), ProfileType.Occupancy, prof, false));
            
            prof = new float[] { 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 0f, 0f };
            profilesDictField.Add(RM.GetString("ProfileName_1BedAptLivingKitchenOcc"), new Profiles(RM.GetString("ProfileName_1BedAptLivingKitchenOcc"), ProfileType.Occupancy, prof, false));
            
            prof = new float[] { 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0f, 0f };
            profilesDictField.Add(RM.GetString("ProfileName_1BedAptLivingRoomOcc"), new Profiles(RM.GetString("ProfileName_1BedAptLivingRoomOcc"), ProfileType.Occupancy, prof, false));
            
            prof = new float[] { 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0.25f, 0.25f, 0.25f, 0.25f, 0.25f, 0.25f, 0.25f, 0.25f, 0.25f, 0.25f, 0.25f, 0.25f, 0.25f, 0f, 0f };
            profilesDictField.Add(RM.GetString("ProfileName_1BedAptKitchenOcc"), new Profiles(RM.GetString("ProfileName_1BedAptKitchenOcc"), ProfileType.Occupancy, prof, false));
            
            prof = new float[] { 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 2f, 0f, 0f };
            profilesDictField.Add(RM.GetString("ProfileName_2BedAptLivingKitchenOcc"), new Profiles(RM.GetString("ProfileName_2BedAptLivingKitchenOcc"), ProfileType.Occupancy, prof, false));
           
            prof = new float[] { 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 1.5f, 1.5f, 1.5f, 1.5f, 1.5f, 1.5f, 1.5f, 1.5f, 1.5f, 1.5f, 1.5f, 1.5f, 1.5f, 0f, 0f };
            profilesDictField.Add(RM.GetString("ProfileName_2BedAptLivingRoomOcc"), new Profiles(RM.GetString("ProfileName_2BedAptLivingRoomOcc"), ProfileType.Occupancy, prof, false));
            
            prof = new float[] { 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0.5f, 0.5f, 0.5f, 0.5f, 0.5f, 0.5f, 0.5f, 0.5f, 0.5f, 0.5f, 0.5f, 0.5f, 0.5f, 0f, 0f };
            profilesDictField.Add(RM.GetString("ProfileName_2BedAptKitchenOcc"), new Profiles(RM.GetString("ProfileName_2BedAptKitchenOcc"), ProfileType.Occupancy, prof, false));
            
            prof = new float[] { 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 3f, 3f, 3f, 3f, 3f, 3f, 3f, 3f, 3f, 3f, 3f, 3f, 3f, 0f, 0f };
            profilesDictField.Add(RM.GetString("ProfileName_3BedAptLivingKitchenOcc"), new Profiles(RM.GetString("ProfileName_3BedAptLivingKitchenOcc"), ProfileType.Occupancy, prof, false));
           
            prof = new float[] { 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 2.25f, 2.25f, 2.25f, 2.25f, 2.25f, 2.25f, 2.25f, 2.25f, 2.25f, 2.25f, 2.25f, 2.25f, 2.25f, 0f, 0f };
            profilesDictField.Add(RM.GetString("ProfileName_3BedAptLivingRoomOcc"), new Profiles(RM.GetString("ProfileName_3BedAptLivingRoomOcc"), ProfileType.Occupancy, prof, false));
            
            prof = new float[] { 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0.75f, 0f, 0f };
            profilesDictField.Add(RM.GetString("ProfileName_3BedAptKitchenOcc"), new Profiles(RM.GetString("ProfileName_3BedAptKitchenOcc"), ProfileType.Occupancy, prof, false));
            
            prof = new float[] { 1.4f, 1.4f, 1.4f, 1.4f, 1.4f, 1.4f, 1.4f, 1.4f, 2f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 2f, 1.4f  };
            profilesDictField.Add(RM.GetString("ProfileName_DoubleBedroomOcc"), new Profiles(RM.GetString("ProfileName_DoubleBedroomOcc"), ProfileType.Occupancy, prof, false));
            
            prof = new float[] { 0.7f, 0.7f, 0.7f, 0.7f, 0.7f, 0.7f, 0.7f, 0.7f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 1f, 0.7f };
            profilesDictField.Add(RM.GetString("ProfileName_SingleBedroomOcc"), new Profiles(RM.GetString("ProfileName_SingleBedroomOcc"), ProfileType.Occupancy, prof, false));
            
            // These two are typed Thermostat, so ZoneData.setProfile accepts them only for the
            // heating or cooling slot.
            prof = new float[] { -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f, -50f };
            profilesDictField.Add(RM.GetString("ProfileName_NoHeating"), new Profiles(RM.GetString("ProfileName_NoHeating"), ProfileType.Thermostat, prof, false));

            prof = new float[] { 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f, 150f };
            profilesDictField.Add(RM.GetString("ProfileName_NoCooling"), new Profiles(RM.GetString("ProfileName_NoCooling"), ProfileType.Thermostat, prof, false));

            int schCount = 0;
            // Document schedules are read by index from 0 until GetSchedule returns null, one
            // Schedule profile each.
            while (theTBD.Building.GetSchedule(schCount) != null)
            {
                prof = new float[24];
                for (int i = 0; i < 24; i++)
                {
                    // The schedule is read at indices 1 to 24 into slots 0 to 23, and signs are
                    // dropped: a stored -1 at schedule index 5 becomes 1 in slot 4.
                    prof[i] = Math.Abs(theTBD.Building.GetSchedule(schCount)[i + 1]);
                }
                // Keyed by the schedule's own name; a schedule named like a built-in profile, or
                // two schedules sharing a name, makes Add throw.
                profilesDictField.Add(theTBD.Building.GetSchedule(schCount).name, new Profiles(theTBD.Building.GetSchedule(schCount).name, ProfileType.Schedule, prof, false));
                schCount++;
            }

            prof = new float[] { 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 0f, 1f, 1f, 1f, 1f, 1f, 0f };
            // Added after the document schedules, so a document schedule already using this
            // localized name makes this Add throw.
            profilesDictField.Add(RM.GetString("ProfileName_DefaultLightingSch"), new Profiles(RM.GetString("ProfileName_DefaultLightingSch"), ProfileType.Schedule, prof, false));
        }
    }
}
