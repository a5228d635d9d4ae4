/*
 * Keeps a pool of Roslyn code editor controls so they can be reused instead of built anew.
 * getNextEditor hands out the first editor not marked in use, creating and adding one only when
 * every editor is taken, and then marks it in use. AbandonAllEditors frees every editor at once
 * but discards none, and nothing here removes editors from the pool.
 */
using ICSharpCode.AvalonEdit.Document;
using RoslynPad.Editor;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;

namespace TasGenOpt.TabControls.tcScripting.codeEditRecycle
{
    class CodeEditorWindow
    {
        public CodeEditorWindow(){}
        public RoslynCodeEditor Editor { get; set; }
        public Boolean InUse { get; set; }
        public Boolean IsInitialised { get; set; }
    }

    class RoslynCodeEditorRecycler
    {
        public List<CodeEditorWindow> Editors { get; set; }

        public RoslynCodeEditorRecycler()
        {
            Editors = new List<CodeEditorWindow>();
        }

        public CodeEditorWindow getNextEditor()
        {
            CodeEditorWindow e = Editors.Where(x => x.InUse == false).FirstOrDefault();

            if(e == null)
            {
                e = new CodeEditorWindow();
                e.Editor = new RoslynCodeEditor();
                Editors.Add(e);
            }

            e.InUse = true;

            return e;
        }

        public void AbandonAllEditors()
        {
            foreach(CodeEditorWindow e in this.Editors)
            {
                e.InUse = false;
            }
        }
    }
}
