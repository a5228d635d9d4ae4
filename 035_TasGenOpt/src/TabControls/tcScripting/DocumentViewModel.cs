using System;
using System.IO;
using RoslynPad.Roslyn;
using TasGenComm.TasFiles;
using TasGenOpt.TabControls.tcScripting.tcVariables;
using TasGenOpt.TabControls.tcScripting.tvScripts;

namespace TasGenOpt.TabControls.tcScripting
{
    /// <summary>
    /// The script editor's data context: the Roslyn host and editor document it belongs to, the
    /// project's variables and TAS outputs, and the example scripts beside the program.
    /// </summary>
    public class DocumentViewModel
    {
        public DocumentViewModel(RoslynHost host, string workingDirectory)
        {
            Host = host;
            WorkingDirectory = workingDirectory;
        }

        public RoslynHost Host { get; }
        public string WorkingDirectory { get; }
        public object DocumentId { get; private set; }
        public tasVariableManager VariableManager { get; private set; }
        public ExampleScriptManager ScriptManager { get; private set; }

        public void Initialize(object documentId, TasFileManager fileManager)
        {
            DocumentId = documentId;
            VariableManager = new tasVariableManager();
            VariableManager.initialise(fileManager);
            ScriptManager = new ExampleScriptManager(Directory.CreateDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Scripts")).FullName);
        }
    }
}
