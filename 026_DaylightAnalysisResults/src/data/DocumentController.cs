/*
 * Keeps the single open results document. A lazily created shared instance holds each
 * calculation's result set, the zones keyed by name, the document info, report settings and a
 * persistence manager pointed at the file. Load clears everything, checks the info record and
 * version, then reads the first stored record of each result type and all zones. Save writes the
 * non-null sets, zones and info to the given path. Result sets are read and replaced by
 * calculation type, and both change events fire after a save or a completed load.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DaylightAnalysisResults.data.persistence;
using System.Windows.Forms;
using DaylightAnalysisResults.data.Exceptions;
using NHibernate.Exceptions;
using System.Xml.Serialization;
using System.IO;
namespace DaylightAnalysisResults.data
{
    public class DAResultDocument
    {
        /// <summary>
        /// Static, so its subscribers survive ForceClose replacing the shared instance; DataChanged
        /// subscribers are lost with the old instance.
        /// </summary>
        public static event DataChangedEventHandler DocumentChanged;
        public event DataChangedEventHandler DataChanged;

        static DAResultDocument doc;

        PersistenceManager persitenceManager = new PersistenceManager();

        //DaylightFactor
        resDaylightFactorSet results_DFSet;
        resDaylightDistributionSet results_DDset;
        resPOSet results_POSet;
        resEFZset results_EFZSet;
        resAPSHSet results_APSHSet;
        resVSCSet results_VSCSet;

        /// <summary>
        /// Keyed by zone name; clearData swaps in a new dictionary, so references taken earlier
        /// from ZoneData go stale.
        /// </summary>
        Dictionary<string, ZoneData> zoneDatas = new Dictionary<string, ZoneData>();

        public static string docExtension = ".tda";
        /// <summary>
        /// Load refuses any file whose stored version differs from this; new DAResDocInfo records
        /// take it as their version.
        /// </summary>
        public static int currentFileVersion = 1;

        public delegate void DataChangedEventHandler();
        public DAResDocInfo FileInfo = new DAResDocInfo();

        private DAResultDocument() { }

        // Accessor saves period on commonly used instance
        public static DAResultDocument data
        {
            get
            {
                // Created on first access, and again after ForceClose sets it back to null.
                if (doc == null)
                {
                    doc = new DAResultDocument();
                }
                return doc;
            }

        }

        public void Save(String FilePath)
        {
            // Points the store at the path before anything is written; sets that are null are not
            // written.
            persitenceManager.SetFilePath(FilePath);

            //DaylightFactor
            if (results_APSHSet != null)
                persitenceManager.Save<resAPSHSet>(results_APSHSet);
            if (results_DDset != null)
                persitenceManager.Save<resDaylightDistributionSet>(results_DDset);
            if (results_DFSet != null)
                persitenceManager.Save<resDaylightFactorSet>(results_DFSet);
            if (results_EFZSet != null)
                persitenceManager.Save<resEFZset>(results_EFZSet);
            if (results_POSet != null)
                persitenceManager.Save<resPOSet>(results_POSet);
            if (results_VSCSet != null)
                persitenceManager.Save<resVSCSet>(results_VSCSet);
            if (zoneDatas != null)
                persitenceManager.Save<ZoneData>(zoneDatas.Values.ToList());

            // Updated before the info record is written, so the saved row carries the save time
            // and path. Needs FileInfo set, and clearData leaves it null until Load assigns it.
            FileInfo.LastSaved = DateTime.Now;
            FileInfo.FullPath = FilePath;
            if (FileInfo != null)
                persitenceManager.Save<DAResDocInfo>(FileInfo);

            RaiseDataChangedEvent();

        }
        /// <summary>
        /// Copies the database, then closes the session and reloads this document from the copy.
        /// </summary>
        public void SaveAs(string FilePath)
        {
            // Set before the copy, which receives this document.
            FileInfo.FullPath = FilePath;

            persitenceManager.CopyDatabase(FilePath, this);

            // The old session is closed and the document cleared before Load reopens the copied
            // file, so afterwards everything in memory comes from the copy.
            persitenceManager.Close();
            clearData();
            Load(FilePath);
        }
        public void Load(String FilePath)
        {
            // SQLite would create a missing file, so it is refused before the store is pointed at it.
            if (!File.Exists(FilePath))
                throw new InvalidFileException("Cannot find file: " + FilePath);
            //clear current properties.
            clearData();
            persitenceManager.SetFilePath(FilePath);
            try
            {
                // A file that is not this kind of database fails here with an ADO error and is
                // reported as invalid.
                LoadSet<DAResDocInfo>(out FileInfo);
            }
            catch (GenericADOException e)
            {
                Console.WriteLine(e.Message);
                throw new InvalidFileException("Not a valid file, or file is corrupt");
            }
            // A database without a document-info row is not a results file either.
            if (FileInfo == null)
                throw new InvalidFileException("Not a valid file, or file is corrupt");

            // On a mismatch the document stays cleared except for FileInfo, and no change event is
            // raised.
            if (FileInfo.Version != currentFileVersion)
            {
                MessageBox.Show("Couldn't open file from later version of the software.", "Tas Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // Each type is read as a single record; a type with no stored record leaves its set
            // null, which callers treat as no results of that kind.
            LoadSet<resAPSHSet>(out results_APSHSet);
            LoadSet<resDaylightDistributionSet>(out results_DDset);
            LoadSet<resDaylightFactorSet>(out results_DFSet);
            LoadSet<resEFZset>(out results_EFZSet);
            LoadSet<resPOSet>(out results_POSet);
            LoadSet<resVSCSet>(out results_VSCSet);

            var allzones = (List<ZoneData>)persitenceManager.RetrieveAll<ZoneData>();
            if (allzones != null)
            {
                foreach (ZoneData zone in allzones)
                {
                    // Zone names must be unique: a duplicate makes Add throw ArgumentException
                    // partway through, leaving the zones already added.
                    zoneDatas.Add(zone.Name, zone);

                }
            }

            // Overwrites the stored path so it matches where the file was actually opened from.
            FileInfo.FullPath = FilePath;

            RaiseDataChangedEvent();

        }

        /// <summary>
        /// Wrapper function to load each type of result object.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="holder"></param>
        private void LoadSet<T>(out T holder)
        {
            // default(T) is null for these class types, so an empty or null list leaves the set
            // null; when several records are stored only the first is used.
            holder = default(T);
            IList<T> list = persitenceManager.RetrieveAll<T>();
            if (list != null && list.Count > 0)
                holder = list.First();
        }

        public void clearData()
        {
            //DaylightFactor
            if (results_APSHSet != null)
                results_APSHSet = null;
            if (results_DDset != null)
                results_DDset = null;
            if (results_DFSet != null)
                results_DFSet = null;
            if (results_EFZSet != null)
                results_EFZSet = null;
            if (results_POSet != null)
                results_POSet = null;
            if (results_VSCSet != null)
                results_VSCSet = null;
            if (zoneDatas != null)
                zoneDatas = null;

            // Whatever the checks above did, every set ends null here, FileInfo is null and zones
            // start as a new empty dictionary; report settings are not cleared.
            results_APSHSet = null;
            results_DDset = null;
            results_DFSet = null;
            results_EFZSet = null;
            results_POSet = null;
            results_VSCSet = null;
            FileInfo = null;
            zoneDatas = new Dictionary<string, ZoneData>();
        }
        /// <summary>
        /// Closes the store and drops the shared instance, so the next access to data builds a new
        /// document with a new persistence manager.
        /// </summary>
        public static void ForceClose()
        {
            if (doc != null)
            {
                doc.persitenceManager.Close();
                doc = null;
            }
        }

        /// <summary>
        /// Returns null for any type whose set is not loaded, and throws NotImplementedException
        /// for a type not listed.
        /// </summary>
        public object getResultSet(CalculationType type)
        {

            switch (type)
            {
                case CalculationType.APSH:
                    return results_APSHSet;
                case CalculationType.DaylightDistribution:
                    return results_DDset;
                case CalculationType.DaylightFactor:
                    return results_DFSet;
                case CalculationType.EFZ:
                    return results_EFZSet;
                case CalculationType.PermenantOvershadowing:
                    return results_POSet;
                case CalculationType.VSC:
                    return results_VSCSet;
                default:
                    throw new NotImplementedException();
            }
        }

        public void setResultsSet(CalculationType type, object resultsSetObj)
        {
            switch (type)
            {
                case CalculationType.APSH:
                    // as stores null when the object is another type, so passing a VSC set under
                    // APSH clears the APSH slot; this is also why casts of getResultSet results
                    // only ever see the right type or null.
                    results_APSHSet = resultsSetObj as resAPSHSet;
                    break;
                case CalculationType.DaylightDistribution:
                    results_DDset = resultsSetObj as resDaylightDistributionSet;
                    break;
                case CalculationType.DaylightFactor:
                    results_DFSet = resultsSetObj as resDaylightFactorSet;
                    break;
                case CalculationType.EFZ:
                    results_EFZSet = resultsSetObj as resEFZset;
                    break;
                case CalculationType.PermenantOvershadowing:
                    results_POSet = resultsSetObj as resPOSet;
                    break;
                case CalculationType.VSC:
                    results_VSCSet = resultsSetObj as resVSCSet;
                    break;
                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Searches every window of every zone and returns the first whose existing reference
        /// equals the argument by ordinal string comparison, or null if none does.
        /// </summary>
        public wrWindow getWindow(string existingWinRef)
        {
            foreach (ZoneData zd in ZoneData.Values)
            {
                foreach (wrWindow window in zd.Windows)
                {
                    if (window.WindowReferenceExisting == existingWinRef)
                        return window;
                }
            }
            return null;
        }

        public Dictionary<String, ZoneData> ZoneData
        {
            get
            {
                // Returns the live dictionary, so callers that add or remove zones change the
                // document directly.
                return zoneDatas;
            }
        }

        /// <summary>
        /// Holds at most one settings object per runtime type, created on first add; Save does not
        /// write it and clearData does not clear it.
        /// </summary>
        Dictionary<Type, Object> reportSettings;
        public void AddReportSettings(Object o)
        {
            if (reportSettings == null)
                reportSettings = new Dictionary<Type, object>();

            // Keyed by runtime type, so adding an object of a type already held replaces the
            // earlier one.
            Type t = o.GetType();
            if (reportSettings.ContainsKey(t))
            {
                reportSettings[t] = o;
                return;
            }

            reportSettings.Add(t, o);
        }
        public Object GetReportSettings(Type reportObjectType)
        {
            if (reportSettings == null)
                return null;

            if (!reportSettings.ContainsKey(reportObjectType))
                return null;
            return reportSettings[reportObjectType];
        }

        private void RaiseDataChangedEvent()
        {
            // Instance subscribers run before static ones.
            if (DataChanged != null)
                DataChanged();

            if (DocumentChanged != null)
                DocumentChanged();
        }
    }

    #region Helper Classes
    public class enums
    {
        /// <summary>
        /// Returns the member's Description attribute text, or its name when it has none. A value
        /// that matches no single named member, e.g. an undefined number, has no field, so GetField
        /// returns null and the call throws NullReferenceException.
        /// </summary>
        public static string GetDescriptionFromEnumValue(Enum value)
        {
            System.ComponentModel.DescriptionAttribute attribute = value.GetType()
                .GetField(value.ToString())
                .GetCustomAttributes(typeof(System.ComponentModel.DescriptionAttribute), false)
                .SingleOrDefault() as System.ComponentModel.DescriptionAttribute;
            return attribute == null ? value.ToString() : attribute.Description;
        }


    }

    #endregion



}
