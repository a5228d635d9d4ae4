// Stand-in for AvalonDock: 035 imports Xceed.Wpf.AvalonDock.Controls without using a type of it; this keeps the namespace.
namespace Xceed.Wpf.AvalonDock.Controls
{
    internal static class NamespaceHolder
    {
    }
}
