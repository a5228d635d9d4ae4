/*
 * Tree leaf for one script file, shown by its file name without extension, so demo.cs shows as
 * demo.
 */
using System;
using System.IO;

namespace TasGenOpt.TabControls.tcScripting.tvScripts
{
    public class ScriptNode : ScriptTreeItem
    {
        public ScriptNode(String fPath)
        {
            _path = fPath;
            _displayName = System.IO.Path.GetFileNameWithoutExtension(this.Path);
        }
    }
}
