// Stand-in for AvalonDock: a document or tool pane's content, found by its ContentId.
using System.Windows.Markup;

namespace Xceed.Wpf.AvalonDock.Layout
{
    [ContentProperty("Content")]
    public abstract class LayoutContent : LayoutElement
    {
        public string Title { get; set; }
        public string ContentId { get; set; }
        public object Content { get; set; }
        public bool CanClose { get; set; } = true;
    }
}
