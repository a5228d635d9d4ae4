/*
 * A plain control that makes WPF look up its default style by its own type, so a theme template
 * supplies its look.
 */
using System.Windows;
using System.Windows.Controls;

namespace WindowSunDurationCalculator.Tree
{
    public class RowExpander : Control
    {
        static RowExpander()
        {
            DefaultStyleKeyProperty.OverrideMetadata(
                typeof(RowExpander),
                new FrameworkPropertyMetadata(typeof(RowExpander)));
        }
    }
}
