using DaylightAnalysisResults.data;
using DaylightAnalysisResults.ReportCode.ReportSettings;
using DaylightAnalysisResults.ReportCode;

namespace DaylightAnalysisResults.ctrls.SettingCtrls
{
    /// <summary>
    /// Settings page of the report: the base page's options, kept with the document and handed to the report
    /// when the page is left.
    /// </summary>
    public partial class ctrlSettingsDaylightDistribution : ctrlSettingsBase
    {
        public ctrlSettingsDaylightDistribution() : base()
        {
            object o = DAResultDocument.data.GetReportSettings(typeof(rptSettings_DaylightDistribution));

            if (o == null)
                mySettings = new rptSettings_DaylightDistribution();
            else
                mySettings = (rptSettings_DaylightDistribution)o;

            this.settings = this.mySettings;
        }

        public override void pageDeactivated()
        {
            rptBase<rptDaylightDistribution>.Instance.setReportSettings(mySettings);
        }

        private rptSettings_DaylightDistribution mySettings;
    }
}
