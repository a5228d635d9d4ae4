/*
 * Read-only contract for a zone entry in a tree view: its calculation settings, name, floor and
 * building references, room use, zone, icons for default and edit states, floor area, and whether
 * it is single or a pair.
 */
using DaylightAnalysis;
using System.Drawing;

namespace DaylightAnalysisWizard
{
    public interface IZoneTreeViewRepresentation
    {
        #region Properties

        CalculationSettings Settings { get; }

        string Name { get; }

        string FloorRef { get; }

        string BuildingRef { get; }

        string RoomUse { get; }

        Zone Zone { get; }

        ZoneTreeViewType ZoneTreeViewType { get; }

        Image DefaultIcon { get; }

        Image EditIcon { get; }

        double FloorArea { get; }

        #endregion
    }

    public enum ZoneTreeViewType
    {
        single,
        pair
    }
}
