/*
 * Tree group node that collects ScriptNode children. The path constructor names the folder after
 * the parent directory of the given file path and leaves Children null until the first AddScript
 * call creates it.
 */
using System;
using System.Collections.ObjectModel;
using System.IO;

namespace TasGenOpt.TabControls.tcScripting.tvScripts
{
    class ScriptFolder : ScriptTreeItem
    {
        public ScriptFolder() { _children = new ObservableCollection<IScriptTreeItem>(); }
        public ScriptFolder(String Path) 
        {
            _path = Path;
            _displayName = Directory.GetParent(_path).Name;
        }

        public void AddScript(ScriptNode n)
        {
            if(Children == null)
            {
                Children = new ObservableCollection<IScriptTreeItem>();
            }
            Children.Add(n);
        }
    }
}
