// Stand-in for AvalonDock: a node of the layout tree.
using System.Collections.Generic;
using System.Linq;

namespace Xceed.Wpf.AvalonDock.Layout
{
    public abstract class LayoutElement
    {
        public LayoutElement Parent { get; internal set; }

        internal virtual IEnumerable<LayoutElement> ChildElements { get { return Enumerable.Empty<LayoutElement>(); } }

        /// <summary>Every element below this one, depth first.</summary>
        public IEnumerable<LayoutElement> Descendents()
        {
            foreach (LayoutElement c in ChildElements)
            {
                yield return c;
                foreach (LayoutElement d in c.Descendents()) yield return d;
            }
        }
    }
}
