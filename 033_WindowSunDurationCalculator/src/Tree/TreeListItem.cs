using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace WindowSunDurationCalculator.Tree
{
    /// <summary>
    /// The TreeListItem control is a <see cref="ListViewItem"/> that maintains the item's 
    /// <see cref="TreeNode"/>.
    /// </summary>
    public class TreeListItem : ListViewItem, System.ComponentModel.INotifyPropertyChanged
    {
        #region Private Fields

        /// <summary>
        /// The node this row shows. It stays null until the tree assigns it, and every key and
        /// expand action below does nothing until then.
        /// </summary>
        private TreeNode _node = null;

        #endregion Private Fields

        #region Public Constructors

        public TreeListItem()
        {

        }

        #endregion Public Constructors

        #region Public Properties

        /// <summary>
        /// Gets the <see cref="TreeNode"/>.
        /// </summary>
        public TreeNode Node
        {
            get { return _node; }
            // Internal so only this assembly attaches a node. The change notice lets bindings on
            // Node refresh when a row container is reused for another node.
            internal set { _node = value; OnPropertyChanged("Node"); }
        }

        /// <summary>
        /// Identifies the IsExpanded avalon dependency property.
        /// </summary>
        public static readonly DependencyProperty IsExpandedProperty = DependencyProperty.Register("IsExpanded", typeof(bool), typeof(TreeListItem), new PropertyMetadata(false, OnItemsPropertyChanged));

        /// <summary>
        /// Gets whether the item is expanded or not.
        /// </summary>
        public bool IsExpanded
        {
            // Reads and writes go straight to the node, not to the dependency property's stored
            // value. Without a node it reports false and ignores writes.
            get { return Node?.IsExpanded ?? false; }
            set
            {
                if(Node != null)
                {
                    Node.IsExpanded = value;
                }
            }
        }

        #endregion Public Properties

        #region Private Methods

        /// <summary>
        /// Setting IsExpandedProperty, from a binding or style for example, reaches the node only
        /// through this callback. It is registered only on TreeListItem, so d is always one.
        /// </summary>
        private static void OnItemsPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            (d as TreeListItem).IsExpanded = (bool)e.NewValue;
        }

        /// <summary>
        /// This method manage the key down directives
        /// --> on arrow right expand or go to first children if expanded
        /// --> on arrow left collapse or go to parent node if not expanded
        /// --> on add expand if possible
        /// --> on subtract collapse if possible
        /// </summary>
        /// <param name="e">The <see cref="System.Windows.Input.KeyEventArgs"/> instance containing the event data.</param>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (this.Node != null)
            {
                switch (e.Key)
                {
                    case Key.Right:
                        {
                            // Marking the key handled stops the base ListViewItem from also moving
                            // the selection on the same key press.
                            e.Handled = true;

                            // has children not expanded --> expand them
                            if (!this.Node.IsExpanded)
                            {
                                this.Node.IsExpanded = true;
                                this.ChangeFocus(this.Node);
                            }

                            // has children expanded --> enter the first child
                            else if (this.Node.Children.Count > 0)
                            {
                                this.ChangeFocus(this.Node.Children[0]);
                            }

                            break;
                        }
                    case Key.Left:
                        {
                            e.Handled = true;

                            // children expanded --> collpase them first
                            if (this.Node.IsExpanded && this.Node.IsExpandable)
                            {
                                this.Node.IsExpanded = false;
                                this.ChangeFocus(this.Node);
                            }

                            // go to parent node
                            else
                            {
                                this.ChangeFocus(this.Node.Parent);
                            }

                            break;
                        }
                    case Key.Subtract:
                        {
                            e.Handled = true;

                            this.Node.IsExpanded = false;
                            this.ChangeFocus(this.Node);
                            break;
                        }
                    case Key.Add:
                        {
                            e.Handled = true;

                            this.Node.IsExpanded = true;
                            this.ChangeFocus(this.Node);
                            break;
                        }
                }
            }

            // Keys not used above, and every key when there is no node, keep the normal
            // ListViewItem behaviour.
            if (!e.Handled)
            {
                base.OnKeyDown(e);
            }
        }

        /// <summary>
        /// This method changes the focus on the given node
        /// </summary>
        /// <param name="node">The node to be focused</param>
        private void ChangeFocus(TreeNode node)
        {
            TreeList tree = node.Tree;

            if (tree != null)
            {
                // Children that were just expanded may have no container yet. In that case the
                // node is handed to the tree as PendingFocusNode instead of being focused now.
                TreeListItem item = tree.ItemContainerGenerator.ContainerFromItem(node) as TreeListItem;

                if (item != null)
                {
                    item.Focus();
                }
                else
                {
                    tree.PendingFocusNode = node;
                }
            }
        }

        #endregion Private Methods

        #region Public Events

        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// raises a property changed event
        /// </summary>
        /// <param name="name">parameter name</param>
        private void OnPropertyChanged(string name)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(name));
            }
        }
        #endregion Public Events

    }
}
