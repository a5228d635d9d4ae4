/*
 * Builds a two-level tree of example scripts from every file under a directory, for display in a
 * tree view. Each file becomes a ScriptNode grouped under a ScriptFolder named after its immediate
 * parent folder. Files whose parent folders share a name, even at different depths, end up in the
 * same group. SelectedItem searches only the script nodes under each folder, not the folders
 * themselves, and gives null when none is selected.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;

namespace TasGenOpt.TabControls.tcScripting.tvScripts
{
    public class ExampleScriptManager
    {
        private ObservableCollection<IScriptTreeItem> _tree;
        public ExampleScriptManager(String directory)
        {
            _tree = new ObservableCollection<IScriptTreeItem>();
            PopulateTreeView(directory);
        }

        public ObservableCollection<IScriptTreeItem> TreeViewItems
        {
            get{ return _tree; }
        }

        public IScriptTreeItem SelectedItem
        {
            get
            {
                foreach(IScriptTreeItem folder in _tree)
                {
                    foreach (IScriptTreeItem node in folder.Children)
                    {
                        if (node.IsSelected)
                        {
                            return node;
                        }
                    }
                }
                return null;
            }
        }

        public ObservableCollection<IScriptTreeItem> getTreeViewItems()
        { return _tree; }
        private void PopulateTreeView(String directory)
        {
            // An empty directory gives an empty tree, while a missing directory makes
            // EnumerateFiles throw inside the constructor.
            foreach (String path in Directory.EnumerateFiles(directory, "*.*", SearchOption.AllDirectories))
            {
                // Get filename and place into appropriate sub folder folder
                String folderName = Directory.GetParent(path).Name;
                IEnumerable<IScriptTreeItem> items = (from treeitem in _tree where treeitem.DisplayName == folderName select treeitem);

                IScriptTreeItem subItem = null;
                if (items.Count() > 0)
                {
                    subItem = items.First();
                }

                if (subItem == null)
                {
                    subItem = new ScriptFolder(path);
                    _tree.Add(subItem);
                }
                ((ScriptFolder)subItem).AddScript(new ScriptNode(path));
            }
        }
    }
}
