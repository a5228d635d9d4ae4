// Stand-in for AvalonDock: a layout group holding LayoutContent children.
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;

namespace Xceed.Wpf.AvalonDock.Layout
{
    [ContentProperty("Children")]
    public class LayoutDocumentPane : LayoutElement
    {
        public LayoutDocumentPane() { Children = new LayoutCollection<LayoutContent>(this); }

        public LayoutCollection<LayoutContent> Children { get; private set; }


        internal override IEnumerable<LayoutElement> ChildElements { get { return Children; } }
    }
}
