// Stand-in for RoslynPad: a code editor attached to a script host (plain text editor; compile-only, WPF does not run here).
using ICSharpCode.AvalonEdit;
using RoslynPad.Roslyn;

namespace RoslynPad.Editor
{
    public class RoslynCodeEditor : TextEditor
    {
        public RoslynHost Host { get; private set; }
        public string WorkingDirectory { get; private set; }

        /// <summary>Attaches the editor to the host with the given text; returns the document's handle.</summary>
        public object Initialize(RoslynHost host, ClassificationHighlightColors colors, string workingDirectory, string documentText)
        {
            Host = host;
            WorkingDirectory = workingDirectory;
            Text = documentText;
            return Document;
        }
    }
}
