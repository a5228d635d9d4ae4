/*
 * Report type enums. CalculationType values carry Description display names, and MiscReportTypes
 * covers zone drawings and single-zone reports. A value from either is stored in ctrlRptView's
 * type field and told apart by type checks. SerialisationDataType separates data from settings.
 */
using System.ComponentModel;

namespace DaylightAnalysisResults.data
{
    public enum CalculationType
    {
        [Description("Annual Probable Sunlight Hours")]
        APSH,

        [Description("Equivalent First Zone")]
        EFZ,

        [Description("Daylight Factor")]
        DaylightFactor,

        [Description("Daylight Distribution")]
        DaylightDistribution,

        [Description("Permanent Overshadowing")]
        PermenantOvershadowing,

        [Description("Vertical Sky Component")]
        VSC
    }

    /* Enums for other means */

    public enum MiscReportTypes { ZoneDrawings, SingleZoneReport };

    public enum SerialisationDataType { Data, Settings };
}
