/*
 * Declares three shared WPF routed UI commands with their keyboard shortcuts: Exit on Alt+F4,
 * Build on Ctrl+B and Reset Workspace on Alt+R. Each uses the same string for its name and its
 * text, and CustomCommands is its owner type. The commands do nothing by themselves; a
 * CommandBinding in the element tree supplies the code that runs.
 */
using System.Windows.Input;

namespace TasGenOpt.TabControls.tcScripting.Commands
{
    public static class CustomCommands
    {
        public readonly static RoutedUICommand Exit = new RoutedUICommand
                (
                        "Exit",
                        "Exit",
                        typeof(CustomCommands),
                        new InputGestureCollection()
                        {
                                new KeyGesture(Key.F4, ModifierKeys.Alt)
                        }
                );

        public static readonly RoutedUICommand Build = new RoutedUICommand
        (
            "Build",
            "Build",
            typeof(CustomCommands),
            new InputGestureCollection()
            {
                new KeyGesture(Key.B, ModifierKeys.Control)
            }
        );

        public static readonly RoutedUICommand ResetWorkspace = new RoutedUICommand
        (
            "Reset Workspace",
            "Reset Workspace",
            typeof(CustomCommands),
            new InputGestureCollection()
            {
                new KeyGesture(Key.R, ModifierKeys.Alt),
            }
        );
    }
}
