using DaylightAnalysisResults.data;
using DaylightAnalysisResults.ReportCode.ReportSettings;
using DaylightAnalysisResults.ReportCode;

namespace DaylightAnalysisResults.ctrls.SettingCtrls
{
    /// <summary>
    /// Settings page of the report: the base page's options, kept with the document and handed to the report
    /// when the page is left.
    /// </summary>
    public partial class ctrlSettingsEFZ : ctrlSettingsBase
    {
        public ctrlSettingsEFZ() : base()
        {
            object o = DAResultDocument.data.GetReportSettings(typeof(rptSettings_EFZ));

            if (o == null)
                mySettings = new rptSettings_EFZ();
            else
                mySettings = (rptSettings_EFZ)o;

            this.settings = this.mySettings;
        }

        public override void pageDeactivated()
        {
            rptBase<rptEFZ>.Instance.setReportSettings(mySettings);
        }

        private rptSettings_EFZ mySettings;
    }
}
