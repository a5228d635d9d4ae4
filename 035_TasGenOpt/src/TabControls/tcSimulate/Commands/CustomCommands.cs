/*
 * Declares routed UI commands for the simulation tab. Each is created in the static constructor
 * with a name, display text, owner type and a Ctrl+R key gesture, ready for XAML command bindings.
 */
using System.Windows.Input;

namespace TasGenOpt.TabControls.tcSimulate.Commands
{
    /// <summary>
    /// Add new commands here
    /// </summary>
    public static class CustomCommands
    {
        static CustomCommands()
        {
            Simulate = new RoutedUICommand("Simulate", "Simulate", typeof(CustomCommands), new InputGestureCollection()
            {
                new KeyGesture(Key.R, ModifierKeys.Control)
            });
            CancelSimulation = new RoutedUICommand("Cancel", "Cancel", typeof(CustomCommands), new InputGestureCollection()
            {
                new KeyGesture(Key.R, ModifierKeys.Control)
            });






        }

        public static readonly RoutedUICommand Simulate;
        public static readonly RoutedUICommand CancelSimulation;

    }
}
