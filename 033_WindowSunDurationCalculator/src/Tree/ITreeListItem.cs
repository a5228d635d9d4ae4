using System.Collections.ObjectModel;

namespace WindowSunDurationCalculator.Tree
{
    /// <summary>A row of the windows tree: a zone or one of its windows.</summary>
    public interface ITreeListItem
    {
        string Name { get; }
        ObservableCollection<ITreeListItem> Children { get; }
    }
}
