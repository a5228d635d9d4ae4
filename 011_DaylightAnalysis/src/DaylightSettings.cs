/*
 * Holds the parameters of a daylight calculation and, in the derived class, the zones it applies
 * to and the calculation kinds requested per zone. DaylightSettings keeps sky, date, geometry and
 * accuracy values, raises PropertyChanged from most setters, and resets them to per-kind presets
 * in setToDefaults. DaylightCalculationSettings copies those values from an existing
 * DaylightSettings or from a preset, collects zones by GUID through addZone, and re-keys zones and
 * kinds by name when the model document changes. DaylightResults reads CalcTypes with a zone GUID
 * to decide where a result grid belongs.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TAS3D;

namespace DaylightAnalysis
{
    /// <summary>
    /// Zones and CalcTypes are both keyed by zone GUID, but CalcTypes can keep GUIDs that are no
    /// longer in Zones, because removeZone leaves them.
    /// </summary>
    public class DaylightCalculationSettings:DaylightSettings
    {
        private Dictionary<Guid, Zone> zonesField;
        private Dictionary<Guid, List<CalculationTypes>> calcTypesField;

        
        /// <summary>
        /// Created on first access, so callers and the methods below never see null.
        /// </summary>
        public Dictionary<Guid, Zone> Zones
        {
            get
            {
                if (zonesField == null)
                {
                    zonesField = new Dictionary<Guid, Zone>();
                }
                return zonesField;
            }
        }

        /// <summary>
        /// Rebuilds the zone set against a new document by zone name, so zones are re-keyed by the
        /// new document's GUIDs. Zones with no match are dropped. CalcTypes is re-keyed the same way.
        /// </summary>
        public void T3DDocumentChange(T3DDocument toMatch)
        {
            // The new dictionaries are filled first and swapped in only at the end. If Add throws,
            // for example when two old zones match the same new zone, the current sets stay
            // untouched.
            Dictionary<Guid, Zone> nextZones = new Dictionary<Guid, Zone>();
            Dictionary<Guid, List<CalculationTypes>> nextCalcTypes = new Dictionary<Guid, List<CalculationTypes>>();
            Zone matchedZone;
            foreach (Zone z in this.Zones.Values)
            {
                matchedZone = toMatch.getZone(z.Name);
                if (matchedZone != null)
                {
                    nextZones.Add(matchedZone.GUID, matchedZone);
                    // A zone with no calculation kinds gets no CalcTypes entry under its new GUID.
                    if (CalcTypes.ContainsKey(z.GUID))
                    {
                        nextCalcTypes[matchedZone.GUID] = CalcTypes[z.GUID];
                    }
                }
                else
                {
                    // The unmatched zone is only reported on the console and never reaches
                    // nextZones.
                    Console.WriteLine("Missing zone; this shouldn't happen. " + z.Name);
                }
            }
            zonesField = nextZones;
            calcTypesField = nextCalcTypes;
        }

        /// <summary>
        /// Copies all twelve value settings one by one; Zones, CalcTypes and tagOverridesField
        /// start empty or null. The setters' events reach no one, since no handler can be attached
        /// to this new object yet.
        /// </summary>
        public DaylightCalculationSettings(DaylightSettings inputSettings)
        {
            this.AreaMarginFromWalls = inputSettings.AreaMarginFromWalls;
            this.BuildingGridAngle=inputSettings.BuildingGridAngle;
            this.CalculationDate = inputSettings.CalculationDate;
            this.DaylightAccuracy = inputSettings.DaylightAccuracy;
            this.DisplayGridSize = inputSettings.DisplayGridSize;
            this.OmitExternalSurfaces = inputSettings.OmitExternalSurfaces;
            this.SkyType = inputSettings.SkyType;
            this.SunAndSky = inputSettings.SunAndSky;
            this.SkyClarityField = inputSettings.SkyClarityField;
            this.WorkingPlaneHeight = inputSettings.WorkingPlaneHeight;
            this.GlassCompletelyTransparent = inputSettings.GlassCompletelyTransparent;
            this.usePanePosition = inputSettings.usePanePosition;
        }
        /// <summary>
        /// The implicit base constructor applies the field defaults first, and setToDefaults then
        /// overwrites them with the preset for type.
        /// </summary>
        public DaylightCalculationSettings(CalculationTypes type)
        {
            setToDefaults(type);
        }

        /// <summary>
        /// Only the first call for a GUID stores the zone and starts a fresh kind list, replacing
        /// any list left behind by removeZone. Later calls append, duplicates included, and keep
        /// the zone object stored first.
        /// </summary>
        public void addZone(Zone zone, CalculationTypes calcType)
        {
            if (!Zones.ContainsKey(zone.GUID))
            {
                Zones.Add(zone.GUID, zone);
                CalcTypes[zone.GUID] = new List<CalculationTypes>();
            }
            CalcTypes[zone.GUID].Add(calcType);
        }

        public void removeZone(Zone zone)
        {
            // Tested by value but removed by GUID, and the zone's CalcTypes entry is kept. Reading
            // Zones first guarantees zonesField is not null for Remove.
            if (Zones.ContainsValue(zone))
            {
                zonesField.Remove(zone.GUID);
            }
        }

        public void removeZone(Guid zoneGuid)
        {
            if (Zones.ContainsKey(zoneGuid))
            {
                zonesField.Remove(zoneGuid);
            }
        }

        /// <summary>
        /// Created on first read; assigning null makes the next read start a new empty dictionary.
        /// </summary>
        public Dictionary<Guid, List<CalculationTypes>> CalcTypes
        {
            get
            {
                if (calcTypesField == null)
                {
                    calcTypesField = new Dictionary<Guid, List<CalculationTypes>>();
                }
                return calcTypesField;
            }
            set
            {
                calcTypesField = value;
            }
        }
    }

    /// <summary>
    /// The field initializers give the defaults used by the parameterless constructor;
    /// setToDefaults writes the same fields directly, bypassing the setters.
    /// </summary>
    [Serializable]
    public class DaylightSettings
    {
        private DaylightSkyType SkyTypeField = DaylightSkyType.t3dCIESky;
        /// <summary>
        /// A public field, so writes to it raise no PropertyChanged.
        /// </summary>
        public DaylightSkyCloudiness SkyClarityField = DaylightSkyCloudiness.t3dOvercast;
        private DateTime calculationDateField = new DateTime(2007,6,21,12,0,0);
        private float WorkingPlaneHeightField = 0.9f;
        private float AreaMarginFromWallsField = 0.5f;
        private DaylightAccuracyType DaylightAccuracyField = DaylightAccuracyType.t3dFactors;
        private DaylightSunSky SunAndSkyField = DaylightSunSky.t3dSunAndSky;
        private bool glassCompletelyTransparentField = true;
        private float DisplayGridSizeField = 0.5f;
        private bool BuildingGridAngleField = false;
        private bool OmitExternalSurfacesField = false;
        private bool? usePanePositionField;
        protected Dictionary<string, DaylightSettings> tagOverridesField;

        /// <summary>
        /// Every raise passes empty EventArgs, so handlers learn that something changed but not
        /// which property.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;
        public delegate void PropertyChangedEventHandler(object sender, System.EventArgs e);


        public DaylightSkyType SkyType
        {
            get { return this.SkyTypeField; }
            // Raises before storing, so a handler reading SkyType still sees the old value.
            // OmitExternalSurfaces does the same, while the other raising setters store first.
            set {
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new System.EventArgs());
                }
                this.SkyTypeField = value;
            }
        }

        public DateTime CalculationDate
        {
            get
            {
                return this.calculationDateField;
            }
            set
            {
                this.calculationDateField = value;
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new System.EventArgs());
                }
            }
        }

        /// <summary>
        /// Setters call this after storing, and they raise even when the new value equals the old
        /// one.
        /// </summary>
        protected virtual void RaisePropertyChangedEvent()
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new System.EventArgs());
            }
        }

        public float WorkingPlaneHeight
        {
            get
            {
                return this.WorkingPlaneHeightField;
            }
            set
            {
                this.WorkingPlaneHeightField = value;
                RaisePropertyChangedEvent();
            }
        }

        public float AreaMarginFromWalls
        {
            get
            {
                return this.AreaMarginFromWallsField;
            }
            set
            {
                this.AreaMarginFromWallsField = value;
                RaisePropertyChangedEvent();
            }
        }

        public float DisplayGridSize
        {
            get
            {
                return this.DisplayGridSizeField;
            }
            set
            {
                this.DisplayGridSizeField = value;
                RaisePropertyChangedEvent();
            }
        }

        public bool BuildingGridAngle
        {
            get
            {
                return this.BuildingGridAngleField;
            }
            set
            {
                this.BuildingGridAngleField = value;
                RaisePropertyChangedEvent();
            }
        }

        public DaylightAccuracyType DaylightAccuracy
        {
            get
            {
                return this.DaylightAccuracyField;
            }
            set
            {
                this.DaylightAccuracyField = value;
                RaisePropertyChangedEvent();
            }
        }

        public bool OmitExternalSurfaces
        {
            get
            {
                return this.OmitExternalSurfacesField;
            }
            set {
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new System.EventArgs());
                }
                this.OmitExternalSurfacesField = value;
            }
        }

        public DaylightSunSky SunAndSky
        {
            get
            {
                return this.SunAndSkyField;
            }
            set
            {
                this.SunAndSkyField = value;
                RaisePropertyChangedEvent();
            }
        }
        public bool? usePanePosition
        {
            get
            {
                return this.usePanePositionField;
            }
            set
            {
                this.usePanePositionField = value;
                RaisePropertyChangedEvent();
            }
        }

        public DaylightSettings()
        {
        }
        public DaylightSettings(CalculationTypes type)
        {
            setToDefaults(type);
        }

        /// <summary>
        /// Compares twelve values with exact equality, floats and dates included; a null
        /// usePanePosition differs from false. tagOverridesField is not compared, and a null
        /// argument throws NullReferenceException.
        /// </summary>
        public static bool equalSettings(DaylightSettings settings1, DaylightSettings settings2)
        {
            if (settings1.DaylightAccuracy != settings2.DaylightAccuracy) { return false; }
            if (settings1.SunAndSky != settings2.SunAndSky) { return false; }
            if (settings1.AreaMarginFromWalls != settings2.AreaMarginFromWalls) { return false; }
            if (settings1.WorkingPlaneHeight != settings2.WorkingPlaneHeight) { return false; }
            if (settings1.BuildingGridAngle!= settings2.BuildingGridAngle) { return false; }
            if (settings1.CalculationDate != settings2.CalculationDate) { return false; }
            if (settings1.DisplayGridSize != settings2.DisplayGridSize) { return false; }
            if (settings1.OmitExternalSurfaces != settings2.OmitExternalSurfaces) { return false; }
            if (settings1.SkyClarityField != settings2.SkyClarityField) { return false; }
            if (settings1.SkyType != settings2.SkyType) { return false; }
            if (settings1.glassCompletelyTransparentField != settings2.glassCompletelyTransparentField) { return false; }
            if (settings1.usePanePositionField != settings2.usePanePositionField) { return false; }

            return true;
        }

        /// <summary>
        /// The only property whose setter raises no PropertyChanged.
        /// </summary>
        public bool GlassCompletelyTransparent
        {
            get { return this.glassCompletelyTransparentField; }
            set { this.glassCompletelyTransparentField = value; }
        }

        /// <summary>
        /// Writes fields directly so no per-field events fire. A type matching none of the branches
        /// keeps the current values.
        /// </summary>
        public virtual void setToDefaults(CalculationTypes type)
        {
            // Custom is the only preset with uniform sky clarity, sky-only lighting and
            // non-transparent glass.
            if (type == CalculationTypes.Custom)
            {
                this.SkyTypeField = DaylightSkyType.t3dCIESky;
                this.SkyClarityField = DaylightSkyCloudiness.t3dUniform;
                this.WorkingPlaneHeightField = 0.85f;
                this.AreaMarginFromWallsField = 0.5f;
                this.DisplayGridSizeField = 0.25f;
                this.BuildingGridAngleField = false;
                this.DaylightAccuracyField = DaylightAccuracyType.t3dNoBounce;
                this.OmitExternalSurfacesField = false;
                this.calculationDateField = new DateTime(2007, 6, 21, 12, 0, 0);
                this.SunAndSkyField = DaylightSunSky.t3dSkyOnly;
                this.glassCompletelyTransparentField = false;
                this.usePanePositionField = null;
            }
            else if (type == CalculationTypes.DaylightFactor)
            {
                this.SkyTypeField = DaylightSkyType.t3dCIESky;
                this.SkyClarityField = DaylightSkyCloudiness.t3dOvercast;
                this.WorkingPlaneHeightField = 0.85f;
                this.AreaMarginFromWallsField = 0.5f;
                this.DisplayGridSizeField = 0.5f;
                this.BuildingGridAngleField = false;
                this.DaylightAccuracyField = DaylightAccuracyType.t3dNoBounce;
                this.OmitExternalSurfacesField = false;
                this.calculationDateField = new DateTime(2007, 6, 21, 12, 0, 0);
                this.SunAndSkyField = DaylightSunSky.t3dSunAndSky;
                this.glassCompletelyTransparentField = true;
                this.usePanePositionField = null;
            }
            else if (type == CalculationTypes.DaylightDistribution)
            {
                this.SkyTypeField = DaylightSkyType.t3dCIESky;
                this.SkyClarityField = DaylightSkyCloudiness.t3dOvercast;
                this.WorkingPlaneHeightField = 0.85f;
                this.AreaMarginFromWallsField = 0.1f;
                this.DisplayGridSizeField = 0.25f;
                this.BuildingGridAngleField = false;
                this.DaylightAccuracyField = DaylightAccuracyType.t3dNoBounce;
                this.OmitExternalSurfacesField = false;
                this.calculationDateField = new DateTime(2007, 6, 21, 12, 0, 0);
                this.SunAndSkyField = DaylightSunSky.t3dSunOnly;
                this.glassCompletelyTransparentField = true;
                this.usePanePositionField = null;
            }
            else if (type == CalculationTypes.permanentOvershadowing)
            {
                // This preset has the smallest working plane height, wall margin and grid size of
                // all presets, and its calculation date differs in month from every other preset.
                this.SkyTypeField = DaylightSkyType.t3dCIESky;
                this.SkyClarityField = DaylightSkyCloudiness.t3dClear;
                this.WorkingPlaneHeightField = 0.01f;
                this.AreaMarginFromWallsField = 0.001f;
                this.DisplayGridSizeField = 0.15f;
                this.BuildingGridAngleField = false;
                this.DaylightAccuracyField = DaylightAccuracyType.t3dNoBounce;
                this.OmitExternalSurfacesField = false;
                this.calculationDateField = new DateTime(2007, 3, 21, 12, 0, 0);
                this.SunAndSkyField = DaylightSunSky.t3dSunOnly;
                this.glassCompletelyTransparentField = true;
                this.usePanePositionField = null;
            }
            else if (type == CalculationTypes.VerticalSkyComponent)
            {
                this.SkyTypeField = DaylightSkyType.t3dCIESky;
                this.SkyClarityField = DaylightSkyCloudiness.t3dOvercast;
                this.WorkingPlaneHeightField = 0.75f;
                this.AreaMarginFromWallsField = 0.5f;
                this.DisplayGridSizeField = 1;
                this.BuildingGridAngleField = false;
                this.DaylightAccuracyField = DaylightAccuracyType.t3dNoBounce;
                this.OmitExternalSurfacesField = false;
                this.calculationDateField = new DateTime(2007, 6, 22, 12, 0, 0);
                this.SunAndSkyField = DaylightSunSky.t3dSunAndSky;
                this.glassCompletelyTransparentField = true;
                // VerticalSkyComponent and AnnualProbableSunlightHours are the only presets that
                // set usePanePosition to false rather than null, and both use a grid size of 1.
                this.usePanePositionField = false;
            }
            else if (type == CalculationTypes.AnnualProbableSunlightHours)
            {
                this.SkyTypeField = DaylightSkyType.t3dCIESky;
                this.SkyClarityField = DaylightSkyCloudiness.t3dClear;
                this.WorkingPlaneHeightField = 0.75f;
                this.AreaMarginFromWallsField = 0.5f;
                this.DisplayGridSizeField = 1f;
                this.BuildingGridAngleField = false;
                this.DaylightAccuracyField = DaylightAccuracyType.t3dNoBounce;
                this.OmitExternalSurfacesField = false;
                this.calculationDateField = new DateTime(2007, 6, 30, 12, 0, 0);
                this.SunAndSkyField = DaylightSunSky.t3dSunOnly;
                this.glassCompletelyTransparentField = true;
                this.usePanePositionField = false;
            }
                // Raised once on every call, whichever branch ran.
                this.RaisePropertyChangedEvent();
        }
    }
}
