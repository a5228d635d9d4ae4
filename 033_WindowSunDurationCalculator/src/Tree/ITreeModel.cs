using System.Collections;

namespace WindowSunDurationCalculator.Tree
{
    /// <summary>Supplies the TreeList's items: the children of an item (null asks for the top level).</summary>
    public interface ITreeModel
    {
        IEnumerable GetChildren(object parent);
        bool HasChildren(object parent);
    }
}
