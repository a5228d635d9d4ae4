/*
 * Pairs the existing and proposed versions of one zone for the zone tree view under a single name.
 * When both zones are given, the constructor requires equal names and floor areas within 5
 * percent, and throws otherwise. Floor, building, room use, area and Zone come from the existing
 * zone when present, else from the proposed one. Settings and the shared icons are created on
 * first read.
 */
using System;
using DaylightAnalysis;
using System.Drawing;

namespace DaylightAnalysisWizard {
  public class ZonePair : IZoneTreeViewRepresentation {

    private Zone existingZoneField;

    private Zone proposedZoneField;

    private String nameField;

    private CalculationSettings settingsField;

    private static Image defaultIcon;

    private static Image editIcon;

    /// <summary>
    /// With one zone null no check runs and the name comes from the zone that is present; with both
    /// null the name stays null until a setter supplies one.
    /// </summary>
    public ZonePair(Zone ExistingZone, Zone ProposedZone) {
      existingZoneField = ExistingZone;
      proposedZoneField = ProposedZone;
      bool noNameErrors = true;
      if (existingZoneField == null) {
        existingZoneField = null;
        noNameErrors = false;
      }
      if (proposedZoneField == null) {
        proposedZoneField = null;
        noNameErrors = false;
      }
      if (noNameErrors) {
        if (existingZoneField.Name == proposedZoneField.Name) {
          nameField = existingZoneField.Name;
        } else {
          throw new ZoneNameMismatchException("When creating a zone pair, zones must have the same name. \nExisting: " + ExistingZone.Name + "\nProposed: " + ProposedZone.Name);
        }
        // Checked only after the names match, so a pair with different names reports the name
        // error first.
        if (!zoneAreasMatch()) {
          throw new ZoneAreaMismatchException(existingZoneField.Name + " has a different floor area to " + proposedZoneField.Name);
        }
      } else {
        if (existingZoneField != null) {
          nameField = existingZoneField.Name;
        } else if (proposedZoneField != null) {
          nameField = proposedZoneField.Name;
        }
      }

    }

    public Zone ExistingZone {
      get {
        return existingZoneField;
      }
      set {
        // Takes the name only when none is set yet; replacing a zone neither renames the pair nor
        // re-runs the checks. A null value while the name is null throws NullReferenceException.
        existingZoneField = value;
        if (nameField == null) {
          nameField = existingZoneField.Name;
        }
      }
    }

    public Zone ProposedZone {
      get {
        return proposedZoneField;
      }
      set {
        proposedZoneField = value;
        if (nameField == null) {
          nameField = proposedZoneField.Name;
        }
      }
    }

    public String Name {
      get {
        return nameField;
      }
    }

    /// <summary>
    /// These getters fall back to the proposed zone, so with both zones null they throw.
    /// </summary>
    public String FloorRef { 
      get {
        if (ExistingZone!=null) return ExistingZone.FloorName;
        return ProposedZone.FloorName;
      } 
    }

    public String BuildingRef { 
      get {
        if (ExistingZone != null) return ExistingZone.BuildingName;
        return ProposedZone.BuildingName;
      }
    }

    public String RoomUse { 
      get {
        if (ExistingZone != null) return ExistingZone.RoomUse;
        return ProposedZone.RoomUse;
      }
    }

    public Zone Zone { 
      get {
        if (ExistingZone != null) return ExistingZone;
        return ProposedZone;
      }
    }

    public ZoneTreeViewType ZoneTreeViewType { get { return ZoneTreeViewType.pair; } }

    /// <summary>
    /// Static, so every pair shares one image, loaded from resources on the first read.
    /// </summary>
    public Image DefaultIcon { get {
        if (defaultIcon == null) {
          defaultIcon = Properties.Resources.zone_pair_blue_red;
        }
        return defaultIcon;
      } }
    public Image EditIcon { get {
        if (editIcon == null) {
          editIcon = Properties.Resources.zone_pair_blue_red_pencil;
        }
        return editIcon;
      } }

    public double FloorArea { 
      get {
        if (ExistingZone != null) return ExistingZone.FloorArea;
        return ProposedZone.FloorArea;
      }
    }

    /// <summary>
    /// Built from Zone, so for a full pair the existing zone's tags and external flag decide the
    /// settings.
    /// </summary>
    public CalculationSettings Settings {
      get {
        if (settingsField==null) {
          settingsField = new CalculationSettings(Zone);
        }
        return settingsField;
      }
    }

    /// <summary>
    /// Are the floor areas of both zones within tolerance percentage?
    /// </summary>
    /// <param name="tolerance"></param>
    /// <returns></returns>
    public bool zoneAreasMatch(double tolerance = 5.0) {
      // An area under 0.001 on either side counts as a match. Otherwise the gap is a percentage of
      // the mean: 95 and 105 give 10/100*100 = 10, above the default 5, so false; 100 and 104 give
      // about 3.9, so true. Both zones must be non-null here.
      if (ExistingZone.FloorArea < 0.001 || ProposedZone.FloorArea < 0.001) {
        return true;
      }
      var average = (ExistingZone.FloorArea + ProposedZone.FloorArea) / 2;
      var percentDifference = Math.Abs(((ExistingZone.FloorArea - ProposedZone.FloorArea) / average) * 100 );
      return percentDifference <= tolerance;
    }
  }

  public class ZoneNameMismatchException : Exception
  {
    public ZoneNameMismatchException() { }
    public ZoneNameMismatchException(string message) : base(message) { }
    public ZoneNameMismatchException(string message, Exception inner) : base(message, inner) { }
  }

  public class ZoneAreaMismatchException : Exception
  {
    public ZoneAreaMismatchException() { }
    public ZoneAreaMismatchException(string message) : base(message) { }
    public ZoneAreaMismatchException(string message, Exception inner) : base(message, inner) { }
  }

}
