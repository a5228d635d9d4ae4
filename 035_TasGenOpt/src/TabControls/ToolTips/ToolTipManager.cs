/*
 * Keeps tooltip entries keyed by layout content id and applies them to the scripting control's
 * docked content. The constructor fills the dictionary with three fixed entries; after
 * RegisterListener, each LayoutContentLoaded event from ctrlScripting looks up its content id and,
 * when an entry exists, sets the loaded object's ToolTip to a newly built one.
 */
using System.Collections.Generic;
using TasGenOpt.TabControls.tcScripting;

namespace TasGenOpt.TabControls.ToolTips
{
    internal class ToolTipManager
    {
        public Dictionary<string, ToolTipEntry> Entries;

        public ToolTipManager()
        {
            Entries = new Dictionary<string, ToolTipEntry>();
            Init();
        }

        /// <summary>
        /// Dictionary.Add throws on a duplicate id, including the three ids already added by Init.
        /// </summary>
        public void AddEntry(ToolTipEntry entry)
        {
            Entries.Add(entry.AssociatedContentID, entry);
        }

        /// <summary>
        /// An unknown id gives null rather than throwing; a null id makes ContainsKey throw.
        /// </summary>
        public ToolTipEntry GetEntry(string AssociatedID)
        {
            if (Entries.ContainsKey(AssociatedID))
                return Entries[AssociatedID];
            else
                return null;
        }

        private void Init()
        {
            // Each key equals the entry's own AssociatedContentID, the same key AddEntry would
            // use.
            Entries.Add("_mainScriptLayoutDocument", new ToolTipEntry("_mainScriptLayoutDocument", "Main Tas Script", mainScriptLayoutDocToolTipText));
            Entries.Add("dockCompilationWarnings", new ToolTipEntry("dockCompilationWarnings", "Compilation Warnings", dockCompilationWarningsToolTipText));
            Entries.Add("dockScripts", new ToolTipEntry("dockScripts", "Example Scripts", dockScriptsToolTipText));
        }

        #region ctrlScripting

        /// <summary>
        /// Each call adds another subscription, so registering twice sets the tooltip twice per
        /// event.
        /// </summary>
        internal void RegisterListener(ctrlScripting ctrlScripting)
        {
            ctrlScripting.LayoutContentLoaded += CtrlScripting_LayoutContentLoaded;
        }

        private void CtrlScripting_LayoutContentLoaded(string contentID, object content)
        {
            var entry = GetEntry(contentID);
            if (entry == null)
                return;

            // The content object is bound at run time, so it needs a settable ToolTip property or
            // the assignment throws a binder exception.
            dynamic dContent = content;
            dContent.ToolTip = entry.ToolTipObject;
        }


        /// <summary>
        /// Lines in these texts are separated by carriage returns only.
        /// </summary>
        private string mainScriptLayoutDocToolTipText
        {
            get
            {
                const string t = "When simulating, this c# script is executed multiple times.\r" +
                    "Each time it is executed, the variables that have been set up in the\r" +
                    "variables window can be automatically changed to minimise a cost function. \r" +
                    "\r" +
                    "Multiple output variables can be setup in the 'output variables' window.\r" +
                    "\r" +
                    "Press 'Build' to check the script for errors before switching to the 'Simulate' tab.";

                return t; 
            }
        }

        private string dockCompilationWarningsToolTipText
        {
            get
            {
                const string t = "After pressing the 'Build' button, script is checked for syntax errors and problems\r" +
                    "with the logic in the script. The message is displayed with a line number so the offending\r" +
                    "code can easily be identified.\r" +
                    "\r" +
                    "A script with errors cannot be simulated, but a script with warnings can.";

                return t;
            }
        }

        private string dockScriptsToolTipText
        {
            get
            {
                const string t = "This panel contains a library of example scripts and snippets of code that may\r" +
                    "be useful. You can add your own scripts to this library for future use.";

                return t;
            }
        }

        #endregion

    }
}
