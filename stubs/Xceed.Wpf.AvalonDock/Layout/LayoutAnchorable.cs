// Stand-in for AvalonDock: a tool pane that can be shown or hidden.
namespace Xceed.Wpf.AvalonDock.Layout
{
    public class LayoutAnchorable : LayoutContent
    {
        public bool IsVisible { get; set; } = true;
    }
}
