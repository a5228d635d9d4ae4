/*
 * Describes a node of the script tree that can be selected and shown with an icon; it nests
 * further nodes in an ObservableCollection, which raises change notifications.
 */
using System.Collections.ObjectModel;

namespace TasGenOpt.TabControls.tcScripting.tvScripts
{
    public interface IScriptTreeItem
    {
        string DisplayName { get; set; }
        bool IsSelected { get; set; }
        object Icon { get; set; }
        string Path { get; set; }
        ObservableCollection<IScriptTreeItem> Children { get; set; }
    }
}
