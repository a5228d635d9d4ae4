using System.Runtime.InteropServices;

namespace TM59Wizard.RunAsDll
{
    /// <summary>
    /// The event source interface that TM59WizardApp names for its COM clients; the wizard raises no events.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface TM59WizardAppEvents
    {
    }
}
