using DaylightAnalysisResults.data;
using DaylightAnalysisResults.ReportCode.ReportSettings;
using DaylightAnalysisResults.ReportCode;

namespace DaylightAnalysisResults.ctrls.SettingCtrls
{
    /// <summary>
    /// Settings page of the report: the base page's options, kept with the document and handed to the report
    /// when the page is left.
    /// </summary>
    public partial class ctrlSettingsDaylightFactor : ctrlSettingsBase
    {
        public ctrlSettingsDaylightFactor() : base()
        {
            object o = DAResultDocument.data.GetReportSettings(typeof(rptSettings_DaylightFactor));

            if (o == null)
                mySettings = new rptSettings_DaylightFactor();
            else
                mySettings = (rptSettings_DaylightFactor)o;

            this.settings = this.mySettings;
        }

        public override void pageDeactivated()
        {
            rptBase<rptDaylightFactor>.Instance.setReportSettings(mySettings);
        }

        private rptSettings_DaylightFactor mySettings;
    }
}
