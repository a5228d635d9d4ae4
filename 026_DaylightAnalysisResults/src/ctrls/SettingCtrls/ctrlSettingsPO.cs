using DaylightAnalysisResults.data;
using DaylightAnalysisResults.ReportCode.ReportSettings;
using DaylightAnalysisResults.ReportCode;

namespace DaylightAnalysisResults.ctrls.SettingCtrls
{
    /// <summary>
    /// Settings page of the report: the base page's options, kept with the document and handed to the report
    /// when the page is left.
    /// </summary>
    public partial class ctrlSettingsPO : ctrlSettingsBase
    {
        public ctrlSettingsPO() : base()
        {
            object o = DAResultDocument.data.GetReportSettings(typeof(rptSettings_PO));

            if (o == null)
                mySettings = new rptSettings_PO();
            else
                mySettings = (rptSettings_PO)o;

            this.settings = this.mySettings;
        }

        public override void pageDeactivated()
        {
            rptBase<rptPermenantOvershadowing>.Instance.setReportSettings(mySettings);
        }

        private rptSettings_PO mySettings;
    }
}
