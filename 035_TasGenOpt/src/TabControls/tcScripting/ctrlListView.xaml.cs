/*
 * Chooses whether the script list view control shows imports or references.
 */
namespace TasGenOpt.TabControls.tcScripting
{
    public enum ctrlListViewDisplayOption
    {
        Imports,
        References
    }
}
