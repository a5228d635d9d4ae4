// Stand-in for AvalonEdit: the text an editor shows.
namespace ICSharpCode.AvalonEdit.Document
{
    public class TextDocument
    {
        public string Text { get; set; } = "";
    }
}
