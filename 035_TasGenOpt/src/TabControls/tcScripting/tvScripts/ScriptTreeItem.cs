/*
 * Common base for script tree entries, holding a display name, icon, path, child list and
 * selection flag behind plain properties. Their setters raise no change notification, so values
 * changed in code after binding are not pushed to a bound view.
 */
using System;
using System.Collections.ObjectModel;

namespace TasGenOpt.TabControls.tcScripting.tvScripts
{
    public abstract class ScriptTreeItem : IScriptTreeItem
    {
        protected String _displayName;
        protected object _icon;
        protected String _path;

        protected ObservableCollection<IScriptTreeItem> _children;

        private Boolean _isSelected;


        public object Icon
        {
            get { return _icon; }
            set { _icon = value; }
        }

        public ObservableCollection<IScriptTreeItem> Children
        {
            get { return _children; }
            set { _children = value; }
        }

        public string Path
        {
            get{ return _path; }
            set { _path = value; }

        }

        public string DisplayName
        {
            get { return _displayName; }
            set { _displayName = value; }
        }

        public bool IsSelected
        {
            get { return _isSelected; }
            set { _isSelected = value; }
        }


    }
}
