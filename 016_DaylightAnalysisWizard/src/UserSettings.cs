/*
 * Persists the wizard's user preferences as one process-wide object written to a fixed file under
 * the roaming application data folder. get() builds that object on first use, either by loading
 * the file through loadFromFile or by falling back to defaults, and every later caller receives
 * the same instance. Each property setter, and each change event raised by a calculation settings
 * object, calls Save, which rewrites the whole file through GetObjectData. Reading goes through
 * the serialization constructor, which uses the stored version number to decide which keys exist
 * and then re-attaches the change handler so that edits to loaded settings are saved as well.
 */
using System;
using System.IO;
using System.Runtime.Serialization;
using zoneCalcSettings = DaylightAnalysis.DaylightSettings;



namespace DaylightAnalysisWizard
{
    [Serializable]
    public partial class UserSettings : ISerializable
    {
        private const int currentVersionNumber = 2;                                 // Increase this everytime there are new calculation settings!!
        
        /// <summary>
        /// Written under the key FileVersion and read back by the serialization constructor, which
        /// resets it to 2 once loading ends; since the initializer is also 2, a save made by this
        /// code always records version 2.
        /// </summary>
        private int fileVersionNumber = 2;          // default value, might be loaded from file!!!

        /// <summary>
        /// The single instance handed out by get(); it stays null until the first call.
        /// </summary>
        private static UserSettings userSettingsField;

        private UserSettings() 
        { }

        #region properties

        /// <summary>
        /// Returns the shared instance, creating it on the first call. When the file exists, any
        /// load error is written to the console and replaced by a default instance, so callers
        /// always receive a non-null object; when the file is missing, the second check supplies
        /// the default. The result of loadFromFile can itself be a fresh instance if the stored
        /// file was discarded.
        /// </summary>
        public static UserSettings get()
        {
            if (userSettingsField == null)
            {
                if (System.IO.File.Exists(storageFilePathFull))
                {
                    try
                    {
                        userSettingsField = UserSettings.loadFromFile(storageFilePathFull);
                    }
                    catch (System.Exception ex)
                    {
                        userSettingsField = new UserSettings();
                        Console.WriteLine("Could not load user settings:\n" + ex.ToString());
                    } 
                }
            }
            if (userSettingsField == null)
            {
                userSettingsField = new UserSettings();
            }

            return userSettingsField;
        }

        /// <summary>
        /// Static initializers run in text order, so this field and storageFileName must stay above
        /// storageFilePathFull, which combines them; if they were moved below it, Path.Combine
        /// would receive null and the type would fail to initialize.
        /// </summary>
        private static string storagePathField =
            System.IO.Path.Combine(
                Environment.GetFolderPath(
                    Environment.SpecialFolder.ApplicationData),
                Path.Combine("EDSL", "TAS", "DaylightAnalysisWizard"));
        private static string storageFileName = @"UserSettings.xml";
        private static string storageFilePathFull =
            System.IO.Path.Combine(
                storagePathField, storageFileName);
        /// <summary>
        /// Both last-used directories are static, so all instances share them and the serialization
        /// constructor writes straight into them; for a file older than version 2,
        /// lastT3DDirectoryField keeps whatever it held before loading.
        /// </summary>
        private static string lastGALDAVIADirectoryField = null;
        private static string lastT3DDirectoryField = null;

        /// <summary>
        /// Each setter on this class stores the value and then rewrites the whole settings file, so
        /// setting several properties in a row saves once per assignment.
        /// </summary>
        public string LastGALDAVIADirectory
        {
            get
            {
                return lastGALDAVIADirectoryField;
            }
            set
            {
                lastGALDAVIADirectoryField = value;
                this.Save();
            }
        }

        public string LastT3DDirectory
        {
            get
            {
                return lastT3DDirectoryField;
            }
            set
            {
                lastT3DDirectoryField = value;
                this.Save();
            }
        }

        /// <summary>
        /// Created lazily with defaults for its calculation type, and the handler attached here
        /// saves the file whenever the settings object reports a change. A null value loaded from a
        /// file is also replaced here on first access.
        /// </summary>
        public zoneCalcSettings AverageDaylightFactor
        {
            get
            {
                if (AverageDaylightFactorField == null)
                {
                    AverageDaylightFactorField = new zoneCalcSettings();
                    
                    // need to set the default settings for ADF
                    AverageDaylightFactorField.setToDefaults(DaylightAnalysis.CalculationTypes.DaylightFactor);
                    AverageDaylightFactorField.PropertyChanged += new 
                        DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(
                        propertyChangedEventHandler);
                }
                return AverageDaylightFactorField;
            }
        }

        public zoneCalcSettings DaylightDistribution
        {
            get
            {
                if (DaylightDistributionField == null)
                {
                    DaylightDistributionField = new zoneCalcSettings();
                    
                    DaylightDistributionField.setToDefaults(DaylightAnalysis.CalculationTypes.DaylightDistribution);
                    DaylightDistributionField.PropertyChanged += new
                        DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(
                        propertyChangedEventHandler);
                }
                return DaylightDistributionField;
            }
        }

        /// <summary>
        /// Same lazy pattern with the equivalent-first-zone settings type; loadFromFile reads this
        /// property right after deserializing, so it is created there when the file held none.
        /// </summary>
        public EFZZoneCalcSettings EquivalentFirstZone
        {
            get
            {
                if (EquivalentFirstZoneField == null)
                {
                    EquivalentFirstZoneField = new EFZZoneCalcSettings();
                   
                    EquivalentFirstZoneField.setToDefaults(DaylightAnalysis.CalculationTypes.EquivalentFirstZone);
                    EquivalentFirstZoneField.PropertyChanged += new
                        DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(
                        propertyChangedEventHandler);
                }
                return EquivalentFirstZoneField;
            }
        }

        public zoneCalcSettings AnnualProbableSunlightHours
        {
            get
            {
                if (AnnualProbableSunlightHoursField == null)
                {
                    AnnualProbableSunlightHoursField = new zoneCalcSettings();
                    AnnualProbableSunlightHoursField.setToDefaults(DaylightAnalysis.CalculationTypes.AnnualProbableSunlightHours);
                    AnnualProbableSunlightHoursField.PropertyChanged += new
                        DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(
                        propertyChangedEventHandler);
                }
                return AnnualProbableSunlightHoursField;
            }
        }

        public zoneCalcSettings VerticalSkyComponent
        {
            get
            {
                if (VerticalSkyComponentField == null)
                {
                    VerticalSkyComponentField = new zoneCalcSettings();
                    VerticalSkyComponentField.setToDefaults(DaylightAnalysis.CalculationTypes.VerticalSkyComponent);
                    VerticalSkyComponentField.PropertyChanged += new
                        DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(
                        propertyChangedEventHandler);
                }
                return VerticalSkyComponentField;
            }
        }

        public zoneCalcSettings PermanentOvershadowing
        {
            get
            {
                if (PermanentOvershadowingField == null)
                {
                    PermanentOvershadowingField = new zoneCalcSettings();
                    PermanentOvershadowingField.setToDefaults(DaylightAnalysis.CalculationTypes.permanentOvershadowing);
                    PermanentOvershadowingField.PropertyChanged += new
                        DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(
                        propertyChangedEventHandler);
                }
                return PermanentOvershadowingField;
            }
        }

        private CSVFactory.EFZCalculatioMethod efzCalcMethodField;
        public CSVFactory.EFZCalculatioMethod EFZCalculationMethod
        {
            set
            {
                efzCalcMethodField = value;
                this.Save();
            }
            get
            {
                return efzCalcMethodField;
            }
        }

        /// <summary>
        /// The overshadowing run defaults to 6:00 through 18:00, with the minute fields at zero and
        /// a 10-minute interval; the serialization constructor restores these same values for files
        /// older than version 2.
        /// </summary>
        private int PO_StartHourField = 6; // default
        public int PO_StartHour
        {
            set
            {
                PO_StartHourField = value;
                this.Save();
            }
            get
            {
                return PO_StartHourField;
            }
        }

        private int PO_EndHourField = 18; // default
        public int PO_EndHour
        {
            set
            {
                PO_EndHourField = value;
                this.Save();
            }
            get
            {
                return PO_EndHourField;
            }
        }
         
        private int PO_StartMinuteField;
        public int PO_StartMinute
        {
            set
            {
                PO_StartMinuteField = value;
                this.Save();
            }
            get
            {
                return PO_StartMinuteField;
            }
        }
         
        private int PO_EndMinuteField;
        public int PO_EndMinute
        {
            set
            {
                PO_EndMinuteField = value;
                this.Save();
            }
            get
            {
                return PO_EndMinuteField;
            }
        }
         
        private int PO_Interval_MinutesField = 10; // default
        public int PO_Interval_Minutes
        {
            set
            {
                PO_Interval_MinutesField = value;
                this.Save();
            }
            get
            {
                return PO_Interval_MinutesField;
            }
        }

        /// <summary>
        /// Attached to each calculation settings object, so any change reported by one of them is
        /// persisted at once.
        /// </summary>
        private void propertyChangedEventHandler(object sender, EventArgs e)
        {
            this.Save();
        }

        #endregion

        #region saving

        /// <summary>
        /// Writes to the same path that get() reads from, built from the same two static parts.
        /// </summary>
        private void Save()
        {
            this.save(System.IO.Path.Combine(storagePathField, storageFileName));
        }

        /// <summary>
        /// Creates the folder if needed, removes any existing file and writes this object with
        /// BinaryFormatter, so the file holds binary data despite its .xml name. Every exception is
        /// written to the console and swallowed, so a caller such as a property setter never learns
        /// that a save failed, and the in-memory values stay as set.
        /// </summary>
        private void save(string fpath)
        {
            try
            {
                if (System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(fpath)) == false)
                {
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(fpath));
                }
                if (System.IO.File.Exists(fpath) == true)
                {
                    System.IO.File.Delete(fpath);
                }
                System.IO.FileStream f_stream = new System.IO.FileStream(fpath, System.IO.FileMode.Create);
                System.Runtime.Serialization.Formatters.Binary.BinaryFormatter serializer =
                    new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();

                serializer.Serialize(f_stream, this);
                f_stream.Close();
            }
            catch (System.Security.SecurityException ex)
            {
                Console.WriteLine("Insufficient permissions to operate in directory:\n" + ex.ToString());
            }
            catch (System.Exception ex)
            {
                Console.WriteLine("Could not save wizard user settings:\n" + ex.ToString());
            }
        }

        /// <summary>
        /// Deserializes the file and lets any open or format error propagate to get(), which falls
        /// back to defaults. A loaded file whose equivalent-first-zone accuracy is Wiz_Accuracy is
        /// discarded: the file is deleted, a failed delete is only logged, and a fresh default
        /// instance is returned in place of the loaded one.
        /// </summary>
        private static UserSettings loadFromFile(string fpath)
        {
            UserSettings userSettings;
            using (System.IO.FileStream f_stream = new System.IO.FileStream(fpath, System.IO.FileMode.Open))
            {
                System.Runtime.Serialization.Formatters.Binary.BinaryFormatter serializer =
                    new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
                userSettings = (UserSettings)serializer.Deserialize(f_stream);
            }
            // Reading EquivalentFirstZone runs its lazy getter, so a file with no stored EFZ
            // settings is checked against freshly built defaults.
            if (userSettings.EquivalentFirstZone.DaylightAccuracy == TAS3D.DaylightAccuracyType.Wiz_Accuracy)
            {
                try
                {
                    System.IO.File.Delete(fpath);
                }
                catch (System.Exception ex)
                {
                    Console.WriteLine("Couldnt delete UserSettings file: " + ex.Message);
                }
                userSettings = new UserSettings();
            }
            return userSettings;
        }

        #endregion

        #region ISerializable custom

        #region saving
        /// <summary>
        /// These key names form the file format shared with the serialization constructor; renaming
        /// one makes existing files unreadable there, because GetValue, GetString and GetInt32
        /// throw SerializationException for a missing key. Null settings objects are stored as null
        /// and are rebuilt with defaults by the lazy getters after loading.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("FileVersion", fileVersionNumber, typeof(int));
            info.AddValue("ADF", AverageDaylightFactorField, typeof(zoneCalcSettings));
            info.AddValue("DD", DaylightDistributionField, typeof(zoneCalcSettings));
            info.AddValue("EFZ", EquivalentFirstZoneField, typeof(EFZZoneCalcSettings));
            info.AddValue("lastGALDAVIADirectory", lastGALDAVIADirectoryField, typeof(string));
            info.AddValue("APSH", AnnualProbableSunlightHoursField, typeof(zoneCalcSettings));
            info.AddValue("VSC", VerticalSkyComponentField, typeof(zoneCalcSettings));
            info.AddValue("PO", PermanentOvershadowingField, typeof(zoneCalcSettings));
            info.AddValue("EFZCalcMeth", efzCalcMethodField, typeof(CSVFactory.EFZCalculatioMethod));

            info.AddValue("lastT3DDirectory", lastT3DDirectoryField, typeof(string));

            // The keys below are written by every save but read back only when the stored version
            // is above 1.
            info.AddValue("PO_Start_Hour", this.PO_StartHourField); // only in version 2
            info.AddValue("PO_End_Hour", this.PO_EndHourField); // only in version 2
            info.AddValue("PO_Start_Minute", this.PO_StartMinuteField); // only in version 2
            info.AddValue("PO_End_Minute", this.PO_EndMinuteField); // only in version 2
            info.AddValue("PO_IntervalMinutes", this.PO_Interval_MinutesField); // only in version 2 
        }
        #endregion


        #region loading
        /// <summary>
        /// Called by BinaryFormatter during loadFromFile. It first sets the fallbacks used when a
        /// file lacks the version 2 keys, then reads the keys present in every version, and reads
        /// the newer keys only when the stored version is above 1. For example, a file stored as
        /// version 1 loads with PO hours 6 to 18, minutes 0 and a 10-minute interval.
        /// </summary>
        public UserSettings(SerializationInfo info, StreamingContext context)
        {
            this.fileVersionNumber = 2;
            this.PO_StartHourField = 6;
            this.PO_EndHourField = 18;
            this.PO_Interval_MinutesField = 10;

            this.fileVersionNumber = (int)info.GetValue("FileVersion", typeof(int));
            this.AverageDaylightFactorField = (zoneCalcSettings)info.GetValue("ADF", typeof(zoneCalcSettings));
            this.DaylightDistributionField = (zoneCalcSettings)info.GetValue("DD", typeof(zoneCalcSettings));
            this.EquivalentFirstZoneField = (EFZZoneCalcSettings)info.GetValue("EFZ", typeof(EFZZoneCalcSettings));
            this.AnnualProbableSunlightHoursField = (zoneCalcSettings)info.GetValue("APSH", typeof(zoneCalcSettings));
            this.VerticalSkyComponentField = (zoneCalcSettings)info.GetValue("VSC", typeof(zoneCalcSettings));
            this.PermanentOvershadowingField = (zoneCalcSettings)info.GetValue("PO", typeof(zoneCalcSettings));
            this.efzCalcMethodField = (CSVFactory.EFZCalculatioMethod)info.GetValue("EFZCalcMeth", typeof(CSVFactory.EFZCalculatioMethod));
            
            lastGALDAVIADirectoryField = info.GetString("lastGALDAVIADirectory");


            if (fileVersionNumber > 1) // in version 2 the T3D directory was added
            {
                lastT3DDirectoryField = info.GetString("lastT3DDirectory");
                // If a file claims version 2 or higher but lacks any of these keys, the read
                // throws, and get() then falls back to a default instance.
                this.PO_StartHourField = info.GetInt32("PO_Start_Hour");
                this.PO_EndHourField = info.GetInt32("PO_End_Hour");
                this.PO_StartMinuteField = info.GetInt32("PO_Start_Minute");
                this.PO_EndMinuteField = info.GetInt32("PO_End_Minute");
                this.PO_Interval_MinutesField = info.GetInt32("PO_IntervalMinutes");
            }

            //Only set if not null (should always have values under current code but this may have changed in previous versions)
            if (AverageDaylightFactorField != null) AverageDaylightFactorField.PropertyChanged -= new DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(propertyChangedEventHandler);
            // Removing the handler before adding it leaves a single subscription per settings
            // object; the lazy getters attach the handler only to objects they create, so these
            // lines attach it to settings read from the file.
            if (AverageDaylightFactorField != null) AverageDaylightFactorField.PropertyChanged += new DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(propertyChangedEventHandler);
            if (DaylightDistributionField != null) DaylightDistributionField.PropertyChanged -= new DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(propertyChangedEventHandler);
            if (DaylightDistributionField != null) DaylightDistributionField.PropertyChanged += new DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(propertyChangedEventHandler);
            if (EquivalentFirstZoneField != null) EquivalentFirstZoneField.PropertyChanged -= new DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(propertyChangedEventHandler);
            if (EquivalentFirstZoneField != null) EquivalentFirstZoneField.PropertyChanged += new DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(propertyChangedEventHandler);
            if (VerticalSkyComponentField != null) VerticalSkyComponentField.PropertyChanged -= new DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(propertyChangedEventHandler);
            if (VerticalSkyComponentField != null) VerticalSkyComponentField.PropertyChanged += new DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(propertyChangedEventHandler);
            if (AnnualProbableSunlightHoursField != null) AnnualProbableSunlightHoursField.PropertyChanged -= new DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(propertyChangedEventHandler);
            if (AnnualProbableSunlightHoursField != null) AnnualProbableSunlightHoursField.PropertyChanged += new DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(propertyChangedEventHandler);
            if (PermanentOvershadowingField != null) PermanentOvershadowingField.PropertyChanged += new DaylightAnalysis.DaylightSettings.PropertyChangedEventHandler(propertyChangedEventHandler);
            
            // The loaded data now holds every version 2 field, using fallbacks where the file
            // lacked them, so the next save labels it version 2.
            this.fileVersionNumber = 2; // after loading it is there!
        }
        #endregion

        #endregion
    }
}
