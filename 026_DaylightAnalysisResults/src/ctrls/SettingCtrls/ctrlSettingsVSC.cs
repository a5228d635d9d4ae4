using DaylightAnalysisResults.data;
using DaylightAnalysisResults.ReportCode.ReportSettings;
using DaylightAnalysisResults.ReportCode;

namespace DaylightAnalysisResults.ctrls.SettingCtrls
{
    /// <summary>
    /// Settings page of the report: the base page's options, kept with the document and handed to the report
    /// when the page is left.
    /// </summary>
    public partial class ctrlSettingsVSC : ctrlSettingsBase
    {
        public ctrlSettingsVSC() : base()
        {
            object o = DAResultDocument.data.GetReportSettings(typeof(rptSettings_VSC));

            if (o == null)
                mySettings = new rptSettings_VSC();
            else
                mySettings = (rptSettings_VSC)o;

            this.settings = this.mySettings;
        }

        public override void pageDeactivated()
        {
            rptBase<rptVSC>.Instance.setReportSettings(mySettings);
        }

        private rptSettings_VSC mySettings;
    }
}
