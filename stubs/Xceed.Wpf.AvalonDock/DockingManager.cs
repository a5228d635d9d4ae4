// Stand-in for AvalonDock: the docking host control; holds its layout tree (plain, compile-only).
using System.Windows.Controls;
using System.Windows.Markup;
using Xceed.Wpf.AvalonDock.Layout;

namespace Xceed.Wpf.AvalonDock
{
    [ContentProperty("Layout")]
    public class DockingManager : Control
    {
        public LayoutRoot Layout { get; set; }
    }
}
