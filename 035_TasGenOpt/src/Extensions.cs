using System.Linq;
using Xceed.Wpf.AvalonDock;
using Xceed.Wpf.AvalonDock.Layout;

namespace TasGenOpt
{
    public static class Extensions
    {

        /// <summary>
        /// Finds a content element of type LayoutContent in the avalondock manager
        /// that has a given ContentId (string) specified in xaml
        /// </summary>
        public static LayoutContent FindDockItemByContentID(this DockingManager manager, string ID)
        {
            var root = manager.Layout;
            // Walks the whole layout tree and returns the first match, so a duplicate ContentId
            // only finds the earlier element. Returns null when nothing matches.
            foreach (var descendant in root.Descendents().OfType<LayoutContent>())
            {
                if (descendant.ContentId == ID)
                { 
                    return descendant as LayoutContent;
                }
            }

            return null;
        }
       
    }
}
