using System.Collections.ObjectModel;

namespace WindowSunDurationCalculator.Model
{
    /// <summary>An entry of the weather picker's tree: a folder (with Items) or a weather year.</summary>
    public interface ITWDTreeItem
    {
        string Name { get; }
        ObservableCollection<ITWDTreeItem> Items { get; }
    }
}
