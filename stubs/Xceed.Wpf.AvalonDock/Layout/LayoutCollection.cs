// Stand-in for AvalonDock: the children of a layout group; sets each child's Parent.
using System.Collections.ObjectModel;

namespace Xceed.Wpf.AvalonDock.Layout
{
    public class LayoutCollection<T> : Collection<T> where T : LayoutElement
    {
        private readonly LayoutElement owner;

        internal LayoutCollection(LayoutElement owner) { this.owner = owner; }

        protected override void InsertItem(int index, T item)
        {
            item.Parent = owner;
            base.InsertItem(index, item);
        }

        protected override void RemoveItem(int index)
        {
            this[index].Parent = null;
            base.RemoveItem(index);
        }
    }
}
