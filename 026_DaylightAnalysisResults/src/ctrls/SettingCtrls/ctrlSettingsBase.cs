/*
 * Base settings panel whose three checkboxes write inverted Hide flags into a shared
 * rptSettings_Base object. It also holds a factory that picks the settings control for each
 * calculation type. A subclass must assign settings before the user can toggle a box, because
 * every handler dereferences it.
 */
using System;
using System.Windows.Forms;
using DaylightAnalysisResults.data;
using DaylightAnalysisResults.ReportCode.ReportSettings;

namespace DaylightAnalysisResults.ctrls.SettingCtrls
{
    public partial class ctrlSettingsBase : ctrlBase
    {
        public ctrlSettingsBase()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Maps each CalculationType to its settings control; any value not listed throws
        /// NotImplementedException.
        /// </summary>
        public static ctrlBase getCtrl(DaylightAnalysisResults.data.CalculationType ctype)
        {
            switch (ctype)
            {
                case CalculationType.APSH:
                    return new ctrlSettingsASPH();

                case CalculationType.DaylightDistribution:
                    return new ctrlSettingsDaylightDistribution();

                case CalculationType.DaylightFactor:
                    return new ctrlSettingsDaylightFactor();

                case CalculationType.EFZ:
                    return new ctrlSettingsEFZ();

                case CalculationType.PermenantOvershadowing:
                    return new ctrlSettingsPO();

                case CalculationType.VSC:
                    return new ctrlSettingsVSC();

                default:
                    throw new NotImplementedException();
            }
        }

        private void chkDisplayZoneSummary_CheckedChanged(object sender, EventArgs e)
        {
            settings.HideResultsSummary = !chkDisplayZoneSummary.Checked;
        }

        /// <summary>
        /// Unchecking the breakdown also unchecks and disables Display Images, which fires that
        /// box's handler and sets HideImages. Rechecking only re-enables the box and leaves it
        /// unchecked.
        /// </summary>
        private void chkDisplayZBZB_CheckedChanged(object sender, EventArgs e)
        {
            settings.HideZoneByZoneBreakdown = !chkDisplayZBZB.Checked;
            if (!chkDisplayZBZB.Checked)
            {
                chkDisplayImages.Checked = false;
                chkDisplayImages.Enabled = false;
            }
            else
                chkDisplayImages.Enabled = true;
        }

        private void chkDisplayImages_CheckedChanged(object sender, EventArgs e)
        {
            settings.HideImages = !chkDisplayImages.Checked;
        }

        /// <summary>
        /// Assigned by a subclass constructor, as ctrlSettingsASPH does with its own settings
        /// object.
        /// </summary>
        protected DaylightAnalysisResults.ReportCode.ReportSettings.rptSettings_Base settings;
    }
}
