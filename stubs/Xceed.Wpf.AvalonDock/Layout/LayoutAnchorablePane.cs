// Stand-in for AvalonDock: a layout group holding LayoutAnchorable children.
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;

namespace Xceed.Wpf.AvalonDock.Layout
{
    [ContentProperty("Children")]
    public class LayoutAnchorablePane : LayoutElement
    {
        public LayoutAnchorablePane() { Children = new LayoutCollection<LayoutAnchorable>(this); }

        public LayoutCollection<LayoutAnchorable> Children { get; private set; }

        public GridLength DockWidth { get; set; }
        public GridLength DockHeight { get; set; }

        internal override IEnumerable<LayoutElement> ChildElements { get { return Children; } }
    }
}
