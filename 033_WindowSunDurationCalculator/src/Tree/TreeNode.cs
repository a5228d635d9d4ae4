/*
 * Wraps one model object for TreeList, holding its Tag, its parent and children that are filled in
 * lazily. Setting IsExpanded asks the tree to insert or remove the rows of its descendants, and
 * PropertyChanged is raised only after the rows have changed. The root has no parent and a null
 * Tag.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;

namespace WindowSunDurationCalculator.Tree
{
    /// <summary>One item of a TreeList's model; expanding it shows its children's rows below it.</summary>
    public class TreeNode : INotifyPropertyChanged
    {
        private bool _isExpanded;

        internal TreeNode(TreeList tree, object tag, TreeNode parent)
        {
            Tree = tree;
            Tag = tag;
            Parent = parent;
            Children = new ObservableCollection<TreeNode>();
        }

        public TreeList Tree { get; }
        public object Tag { get; }
        public TreeNode Parent { get; }
        public ObservableCollection<TreeNode> Children { get; }
        /// <summary>
        /// The root gives -1, so top-level nodes are 0 and their children 1.
        /// </summary>
        public int Level => Parent == null ? -1 : Parent.Level + 1;
        /// <summary>
        /// The root is never expandable. For other nodes the model is asked again on every read.
        /// </summary>
        public bool IsExpandable => Tag != null && Tree.Model != null && Tree.Model.HasChildren(Tag);

        public bool IsExpanded
        {
            get { return _isExpanded; }
            set
            {
                // An unchanged value returns early, so the same rows are never inserted or removed
                // twice.
                if (value == _isExpanded) return;
                _isExpanded = value;
                if (value) Tree.ExpandNode(this); else Tree.CollapseNode(this);
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(IsExpanded)));
            }
        }

        /// <summary>
        /// Sets only the field, with no row change and no event; TreeList uses it for the root.
        /// </summary>
        internal void SetExpanded() => _isExpanded = true;

        public event PropertyChangedEventHandler PropertyChanged;
    }
}
