// Stand-in for AvalonDock: a layout group holding LayoutElement children.
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;

namespace Xceed.Wpf.AvalonDock.Layout
{
    [ContentProperty("Children")]
    public class LayoutPanel : LayoutElement
    {
        public LayoutPanel() { Children = new LayoutCollection<LayoutElement>(this); }

        public LayoutCollection<LayoutElement> Children { get; private set; }

        public Orientation Orientation { get; set; }

        internal override IEnumerable<LayoutElement> ChildElements { get { return Children; } }
    }
}
