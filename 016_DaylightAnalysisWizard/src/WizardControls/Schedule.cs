/*
 * Two option enums: tag kinds, and calculation-plane alignment to wall or window pane.
 */
using DaylightAnalysisWizard.WzdEventArgs;
using System.Windows.Forms;

namespace DaylightAnalysisWizard.WizardControls
{
    public enum tagTypes
    {
        RoomUse,        
        BuildingRef
    }

    public enum calculationPlaneAlignment
    {
        Wall,
        WindowPane
    }
}
