// Stand-in for RoslynPad: the colours a code editor highlights with (plain).
namespace RoslynPad.Editor
{
    public class ClassificationHighlightColors
    {
    }
}
