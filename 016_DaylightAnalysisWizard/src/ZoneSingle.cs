/*
 * Wraps one zone from either the existing or the proposed model for the zone tree view, passing
 * name, floor, building, room use and area straight through from the zone. Existing zones get blue
 * icons and any other type gets red ones; calculation settings are built from the zone on first
 * read.
 */
using System;
using DaylightAnalysis;
using System.Drawing;

namespace DaylightAnalysisWizard {
  public class ZoneSingle : IZoneTreeViewRepresentation {

    private CalculationSettings settingsField;

    private Zone zoneField;

    private T3DType docTypeField;

    public ZoneSingle(Zone zone, T3DType type) {
      zoneField = zone;
      docTypeField = type;
    }

    public CalculationSettings Settings {
      get {
        if (settingsField == null) {
          settingsField = new CalculationSettings(zoneField);
        }
        return settingsField;
      }
    }

    public String Name { get {return zoneField.Name;} }

    public String FloorRef { get {return zoneField.FloorName;} }

    public String BuildingRef { get {return zoneField.BuildingName;} }

    public String RoomUse { get {return zoneField.RoomUse;} }

    public Zone Zone { get { return zoneField; } }

    public ZoneTreeViewType ZoneTreeViewType { get { return ZoneTreeViewType.single; } }

    /// <summary>
    /// Unlike ZonePair, icons are fetched from resources on every read rather than cached.
    /// </summary>
    public Image DefaultIcon { get {
        if (docTypeField==T3DType.Existing) {
          return Properties.Resources.zone_blue;
        }
        return Properties.Resources.zone_red;
      } }
    public Image EditIcon { get {
        if (docTypeField==T3DType.Existing) {
          return Properties.Resources.zone_blue_pencil;
        }
        return Properties.Resources.zone_red_pencil;
      } }

    public double FloorArea { get {return zoneField.FloorArea;} }

    public T3DType DocType { get {return docTypeField;} }

  }
}
