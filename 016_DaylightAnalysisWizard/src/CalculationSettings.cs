/*
 * Holds one zone's daylight calculation settings and on/off switches, seeded from the shared user
 * settings and the zone's tags. The constructor clears settingsOverridden and runs
 * autoDaylightSettings. That method fills the daylight factor, distribution and equivalent first
 * zone groups from the user defaults, then from one matching tag override. It also derives the
 * switches from the zone's external flag and its _OFF tags. Once settingsOverridden is true,
 * further calls change nothing.
 */
using System;
using System.Linq;
using DaylightAnalysis;

namespace DaylightAnalysisWizard {
  [Serializable]
  public partial class CalculationSettings {

    private UserSettings settings = UserSettings.get();
    
    /// <summary>
    /// Set by the grid setters in zoneCalcNode after a user edit; while true, autoDaylightSettings
    /// returns at once and keeps every value and switch as it is.
    /// </summary>
    public bool settingsOverridden;

    public CalculationSettings(Zone autoSettingsZone) {
      settingsOverridden = false;
      autoDaylightSettings(autoSettingsZone, false);
    }

    /// <summary>
    /// preserveOnOff true refreshes only the three numeric groups; false also recomputes the six
    /// switches.
    /// </summary>
    public void autoDaylightSettings(Zone zone, bool preserveOnOff) {
      if (settingsOverridden) {
        return;
      }
      // Defaults are written first so that a matching tag override below can replace them; reading
      // the property creates its object on first use.
      DaylightFactorSettings.AreaMarginFromWalls    = settings.AverageDaylightFactor.AreaMarginFromWalls;
      DaylightFactorSettings.DisplayGridSize      = settings.AverageDaylightFactor.DisplayGridSize;
      DaylightFactorSettings.WorkingPlaneHeight = settings.AverageDaylightFactor.WorkingPlaneHeight;
      // The whole key must be in Tags, and because of the break only the first matching key in the
      // dictionary's enumeration order applies.
      foreach (string s in settings.AverageDaylightFactor.TagOverrides.Keys)
        if (zone.Tags.Contains(s)) {
          DaylightSettings zoneSettings          = settings.AverageDaylightFactor.TagOverrides[s];
          DaylightFactorSettings.AreaMarginFromWalls   = zoneSettings.AreaMarginFromWalls;
          DaylightFactorSettings.WorkingPlaneHeight  = zoneSettings.WorkingPlaneHeight;
          DaylightFactorSettings.DisplayGridSize     = zoneSettings.DisplayGridSize;
          break;
        }
      // Tags are matched by substring here, so a tag such as X_DF_OFF also counts. Example: an
      // internal untagged zone ends with DFON true; an external or DF_OFF-tagged zone ends false.
      if (!preserveOnOff) {
        DFON = true;
        if (zone.isExternal) {
          DFON = false;
        }
        foreach (String tag in zone.Tags) {
          if (tag.Contains(@"DF_OFF")) {
            DFON = false;
            break;
          }
        }
      }
      // Same default-then-override sequence, for the distribution group and DDON.
      DaylightDistributionSettings.AreaMarginFromWalls  = settings.DaylightDistribution.AreaMarginFromWalls;
      DaylightDistributionSettings.DisplayGridSize    = settings.DaylightDistribution.DisplayGridSize;
      DaylightDistributionSettings.WorkingPlaneHeight = settings.DaylightDistribution.WorkingPlaneHeight;
      foreach (string s in settings.DaylightDistribution.TagOverrides.Keys)
        if (zone.Tags.Contains(s)) {
          DaylightSettings zoneSettings = settings.DaylightDistribution.TagOverrides[s];
          DaylightDistributionSettings.AreaMarginFromWalls = zoneSettings.AreaMarginFromWalls;
          DaylightDistributionSettings.WorkingPlaneHeight = zoneSettings.WorkingPlaneHeight;
          DaylightDistributionSettings.DisplayGridSize = zoneSettings.DisplayGridSize;
          break;
        }
      if (!preserveOnOff) {
        DDON = true;
        if (zone.isExternal) {
          DDON = false;
        }
        foreach (String tag in zone.Tags) {
          if (tag.Contains(@"DD_OFF")) {
            DDON = false;
            break;
          }
        }
      }
      // And again for the equivalent first zone group and EFZON.
      EquivalentFirstZoneSettings.AreaMarginFromWalls  = settings.EquivalentFirstZone.AreaMarginFromWalls;
      EquivalentFirstZoneSettings.DisplayGridSize      = settings.EquivalentFirstZone.DisplayGridSize;
      EquivalentFirstZoneSettings.WorkingPlaneHeight   = settings.EquivalentFirstZone.WorkingPlaneHeight;
      foreach (string s in settings.EquivalentFirstZone.TagOverrides.Keys)
        if (zone.Tags.Contains(s)) {
          DaylightSettings zoneSettings = settings.EquivalentFirstZone.TagOverrides[s];
          EquivalentFirstZoneSettings.AreaMarginFromWalls = zoneSettings.AreaMarginFromWalls;
          EquivalentFirstZoneSettings.WorkingPlaneHeight = zoneSettings.WorkingPlaneHeight;
          EquivalentFirstZoneSettings.DisplayGridSize = zoneSettings.DisplayGridSize;
          break;
        }
      if (!preserveOnOff) {
        EFZON = true;
        if (zone.isExternal) {
          EFZON = false;
        }
        foreach (String tag in zone.Tags) {
          if (tag.Contains(@"EFZ_OFF")) {
            EFZON = false;
            break;
          }
        }
      }
      // POON is not reset to a base value here. An external zone turns it on, and a PO_OFF tag
      // then turns it off. An internal untagged zone keeps its current value, which is false on a
      // new instance.
      if (!preserveOnOff) {
        if (zone.isExternal) {
          POON = true;
        }
        foreach (String tag in zone.Tags) {
          if (tag.Contains(@"PO_OFF")) {
            POON = false;
            break;
          }
        }
      }
      // VSCON here and APSHON below can only be lowered, by the external flag or their _OFF tag;
      // otherwise the current value stays, which is true on a new instance.
      if (!preserveOnOff) {
        if (zone.isExternal) {
          VSCON = false;
        }
        foreach (String tag in zone.Tags) {
          if (tag.Contains(@"VSC_OFF")) {
            VSCON = false;
            break;
          }
        }
      }
      if (!preserveOnOff) {
        if (zone.isExternal) {
          APSHON = false;
        }
        foreach (String tag in zone.Tags) {
          if (tag.Contains(@"APSH_OFF")) {
            APSHON = false;
            break;
          }
        }
      }
    }

    /// <summary>
    /// Filled from settings.AverageDaylightFactor.getCopy() on first read; assigning null makes the
    /// next read fetch it again.
    /// </summary>
    public DaylightSettings DaylightFactorSettings {
      get {
        if (AverageDaylightFactorSettingsField == null) {
          AverageDaylightFactorSettingsField = settings.AverageDaylightFactor.getCopy();
        }
        return AverageDaylightFactorSettingsField;
      }
      set {
        AverageDaylightFactorSettingsField = value;
      }
    }

    public DaylightSettings DaylightDistributionSettings {
      get {
        if (DaylightDistributionSettingsField == null) {
          DaylightDistributionSettingsField = settings.DaylightDistribution.getCopy();
        }
        return DaylightDistributionSettingsField;
      }
      set {
        DaylightDistributionSettingsField = value;
      }
    }

    public DaylightSettings EquivalentFirstZoneSettings {
      get {
        if (EquivalentFirstZoneSettingsField == null) {
          EquivalentFirstZoneSettingsField = settings.EquivalentFirstZone.getCopy();
        }
        return EquivalentFirstZoneSettingsField;
      }
      set {
        EquivalentFirstZoneSettingsField = value;
      }
    }

    /// <summary>
    /// Built from the permanentOvershadowing calculation type rather than from user settings, and
    /// never touched by autoDaylightSettings.
    /// </summary>
    public DaylightSettings permanentOvershadowingSettings {
      get {
        if (permanentOvershadowingSettingsField == null) {
          permanentOvershadowingSettingsField = new DaylightSettings(CalculationTypes.permanentOvershadowing);
        }
        return permanentOvershadowingSettingsField;
      }
      set {
        permanentOvershadowingSettingsField = value;
      }
    }

    public bool VSCON {
      get {
        return VSCONField;
      }
      set {
        VSCONField = value;
      }
    }

    public bool POON {
      get {
        return POONField;
      }
      set {
        POONField = value;
      }
    }

    public bool DFON {
      get {
        return DFONField;
      }
      set {
        DFONField = value;
      }
    }

    public bool DDON {
      get {
        return DDONField;
      }
      set {
        DDONField = value;
      }
    }

    public bool EFZON {
      get {
        return EFZONField;
      }
      set {
        EFZONField = value;
      }
    }

    public bool APSHON {
      get {
        return APSHONField;
      }
      set {
        APSHONField = value;
      }
    }

    /// <summary>
    /// These initial values are what POON, VSCON and APSHON keep for an internal zone with no _OFF
    /// tags.
    /// </summary>
    private bool VSCONField = true;
    private bool POONField = false;
    private bool DFONField = true;
    private bool DDONField = true;
    private bool EFZONField = true;
    private bool APSHONField = true;
  }
}
