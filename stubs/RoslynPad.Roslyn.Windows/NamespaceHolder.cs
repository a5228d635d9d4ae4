// Stand-in for RoslynPad: 035 imports the namespace RoslynPad without using a type of it; this keeps the namespace.
namespace RoslynPad
{
    internal static class NamespaceHolder
    {
    }
}
