// Stand-in for AvalonDock: saves the contents' ids, titles and visibility as plain XML and puts them back.
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace Xceed.Wpf.AvalonDock.Layout.Serialization
{
    public class XmlLayoutSerializer
    {
        private readonly DockingManager manager;

        public XmlLayoutSerializer(DockingManager manager) { this.manager = manager; }

        public event EventHandler<LayoutSerializationCallbackEventArgs> LayoutSerializationCallback;

        public void Serialize(TextWriter writer)
        {
            new XElement("Layout", manager.Layout.Descendents().OfType<LayoutContent>().Select(c =>
                new XElement("Content", new XAttribute("ContentId", c.ContentId ?? ""), new XAttribute("Title", c.Title ?? ""),
                    new XAttribute("IsVisible", !(c is LayoutAnchorable) || ((LayoutAnchorable)c).IsVisible)))).Save(writer);
        }

        public void Deserialize(string path)
        {
            XElement saved = XElement.Load(path);
            // AvalonDock replaces the whole layout with the saved one, but this stub keeps the
            // live layout and only restores visibility by ContentId; contents missing from the
            // file stay and raise no callback.
            foreach (LayoutContent c in manager.Layout.Descendents().OfType<LayoutContent>().ToList())
            {
                XElement e = saved.Elements("Content").FirstOrDefault(x => (string)x.Attribute("ContentId") == (c.ContentId ?? ""));
                if (e == null) continue;
                var a = c as LayoutAnchorable;
                if (a != null) a.IsVisible = (bool)e.Attribute("IsVisible");
                var args = new LayoutSerializationCallbackEventArgs(c);
                LayoutSerializationCallback?.Invoke(this, args);
                var siblings = c.Parent == null ? null : c.Parent.ChildElements as IList;
                if (args.Cancel && siblings != null) siblings.Remove(c);
            }
        }
    }
}
