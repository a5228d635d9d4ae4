// Stand-in for AvalonEdit: a plain text editor control holding a TextDocument (compile-only; WPF does not run here).
using System.Windows.Controls;
using ICSharpCode.AvalonEdit.Document;

namespace ICSharpCode.AvalonEdit
{
    public class TextEditor : Control
    {
        private int selectionStart;

        public TextDocument Document { get; set; } = new TextDocument();

        public string Text
        {
            get { return Document.Text; }
            set { Document.Text = value ?? ""; }
        }

        public int SelectionStart
        {
            get { return selectionStart; }
            set { selectionStart = System.Math.Max(0, System.Math.Min(value, Text.Length)); }
        }

        public void Clear()
        {
            Text = "";
            selectionStart = 0;
        }
    }
}
