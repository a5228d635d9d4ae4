// Stand-in for AvalonDock: the top of the layout tree.
using System.Collections.Generic;
using System.Windows.Markup;

namespace Xceed.Wpf.AvalonDock.Layout
{
    [ContentProperty("RootPanel")]
    public class LayoutRoot : LayoutElement
    {
        private LayoutPanel rootPanel;

        public LayoutPanel RootPanel
        {
            get { return rootPanel; }
            set { rootPanel = value; if (value != null) value.Parent = this; }
        }

        internal override IEnumerable<LayoutElement> ChildElements
        {
            // Only the root panel is walked here; AvalonDock's LayoutRoot also holds side panels,
            // floating windows and hidden anchorables.
            get { if (rootPanel != null) yield return rootPanel; }
        }
    }
}
