// Stand-in for LiveCharts: 033 imports LiveCharts.Defaults without using a type of it; this keeps the namespace.
namespace LiveCharts.Defaults
{
    internal static class NamespaceHolder
    {
    }
}
