// Stand-in for AvalonDock: a layout group holding LayoutAnchorablePane children.
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;

namespace Xceed.Wpf.AvalonDock.Layout
{
    [ContentProperty("Children")]
    public class LayoutAnchorablePaneGroup : LayoutElement
    {
        public LayoutAnchorablePaneGroup() { Children = new LayoutCollection<LayoutAnchorablePane>(this); }

        public LayoutCollection<LayoutAnchorablePane> Children { get; private set; }

        public Orientation Orientation { get; set; }
        public GridLength DockWidth { get; set; }

        internal override IEnumerable<LayoutElement> ChildElements { get { return Children; } }
    }
}
