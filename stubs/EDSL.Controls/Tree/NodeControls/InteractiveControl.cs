// Replacement for the maker's controls library (EDSL.Controls): Tree.NodeControls.InteractiveControl, a bound node control the user can change.
namespace EDSL.Controls.Tree.NodeControls
{
    public abstract class InteractiveControl : BindableControl
    {
        /// <summary>Whether the user may change the value.</summary>
        public bool EditEnabled { get; set; } = true;
    }
}
