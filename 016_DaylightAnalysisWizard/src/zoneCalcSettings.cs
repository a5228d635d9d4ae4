/*
 * Serializable daylight settings extended with per-tag override settings keyed by tag name, plus a
 * subclass that adds a sky factor target. The override dictionary is created on first access.
 * Adding an override or changing the target raises the property-changed event. getCopy builds a
 * new instance field by field.
 */
using DaylightAnalysis;
using System;
using System.Collections.Generic;

namespace DaylightAnalysisWizard
{
    [Serializable]
    public class zoneCalcSettings : DaylightSettings
    {
        #region properties

        /// <summary>
        /// Never returns null: a missing dictionary, including one set to null, is replaced by an
        /// empty one on the next get.
        /// </summary>
        public Dictionary<string, DaylightSettings> TagOverrides
        {
            get
            {
                if (this.tagOverridesField == null)
                {
                    this.tagOverridesField = new Dictionary<string, DaylightSettings>();
                }

                return this.tagOverridesField;
            }

            set
            {
                this.tagOverridesField = value;
            }
        }

        #endregion

        #region methods

        /// <summary>
        /// A tag already present throws from Dictionary.Add.
        /// </summary>
        public void addTagOverride(string TagName, DaylightSettings TagSettings)
        {
            TagOverrides.Add(TagName, TagSettings);
            RaisePropertyChangedEvent();
        }

        /// <summary>
        /// A missing tag is ignored; unlike adding, removing raises no property-changed event.
        /// </summary>
        public void removeTagOverride(string TagName)
        {
            // ContainsKey goes through the property, which creates the dictionary, so the field is
            // non-null when Remove uses it directly.
            if (TagOverrides.ContainsKey(TagName))
                tagOverridesField.Remove(TagName);
        }

        public void ChangeMade()
        {
            RaisePropertyChangedEvent();
        }

        /// <summary>
        /// TagOverrides is a new dictionary holding the same override settings, so tags added to or
        /// removed from the copy leave the original's list unchanged.
        /// </summary>
        public zoneCalcSettings getCopy()
        {
            zoneCalcSettings s = new zoneCalcSettings();
            // Settings are copied one by one, so a setting is carried into the copy only if it is
            // listed here.
            s.AreaMarginFromWalls = base.AreaMarginFromWalls;
            s.BuildingGridAngle = BuildingGridAngle;
            s.CalculationDate = base.CalculationDate;
            s.DaylightAccuracy = base.DaylightAccuracy;
            s.DisplayGridSize = base.DisplayGridSize;
            s.GlassCompletelyTransparent = GlassCompletelyTransparent;
            s.OmitExternalSurfaces = base.OmitExternalSurfaces;
            s.SkyClarityField = SkyClarityField;
            s.SkyType = base.SkyType;
            s.SunAndSky = SunAndSky;
            s.TagOverrides = new Dictionary<string, DaylightSettings>(TagOverrides);
            s.WorkingPlaneHeight = WorkingPlaneHeight;
            return s;
        }

        #endregion
    }

    [Serializable]
    public class EFZZoneCalcSettings : zoneCalcSettings
    {
        /// <summary>
        /// Default target of 0.002, also restored by setToDefaults.
        /// </summary>
        private double skyFactorTargetDecimal = 0.002;
        #region properties

        public double SkyFactorTarget
        {
            get
            {
                return skyFactorTargetDecimal;
            }
            set
            {
                skyFactorTargetDecimal = value;
                ChangeMade();
            }
        }

        #endregion

        #region methods

        /// <summary>
        /// The target is reset before the base reset; the field is written directly, so ChangeMade
        /// is not called for it here.
        /// </summary>
        public override void setToDefaults(CalculationTypes type)
        {
            skyFactorTargetDecimal = 0.002;

            base.setToDefaults(type);
        }

        #endregion
    }
}
