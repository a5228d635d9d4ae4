/*
 * Settings panel for the APSH report. It reuses the rptSettings_APSH object stored in the
 * document, or a new one if none is stored, and shares it with the base checkbox handlers. It adds
 * a summary-row checkbox and hands the object to the APSH report singleton when the page is left.
 */
using System;
using System.Windows.Forms;
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.ReportCode.ReportSettings;
using DaylightAnalysisResults.ReportCode;

namespace DaylightAnalysisResults.ctrls.SettingCtrls
{
    public partial class ctrlSettingsASPH : ctrlSettingsBase
    {
        public ctrlSettingsASPH() : base()
        {
            InitializeComponent();

            object o = DAResultDocument.data.GetReportSettings(typeof(rptSettings_APSH));

            if (o == null)
                mySettings = new rptSettings_APSH();
            else
                mySettings = (rptSettings_APSH)o;

            this.settings = this.mySettings;
        }

        public override void pageDeactivated()
        {
            rptBase<rptAPSH>.Instance.setReportSettings(mySettings);
        }

        private rptSettings_APSH mySettings;
        private void chkHideTotalRow_CheckedChanged(object sender, EventArgs e)
        {
            // Checked means the row is shown, so the stored flag is the inverse.
            mySettings.HideZoneSummary = !chkHideTotalRow.Checked;
        }
    }
}
