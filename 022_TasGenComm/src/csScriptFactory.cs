/*
 * Builds a C# script without compiling or running it, with a ScriptArgs object as its globals. It
 * adds debug information, the imports and metadata references from a ReferenceImportManager, and
 * Microsoft.CSharp so scripts can use dynamic.
 */
using Microsoft.CodeAnalysis.Scripting;
using Microsoft.CodeAnalysis.CSharp.Scripting;
using TasGenComm.RefImportManager;


namespace TasGenComm
{
    #region CSScript
    public static class csScriptFactory
    {
        public static Script CreateCSSCript(string strScript)
        {
            ReferenceImportManager RefImportManager = ReferenceImportManager.Create();

            return CSharpScript.Create(strScript,
                ScriptOptions.Default.WithEmitDebugInformation(true)
                                                .AddImports(RefImportManager.getReferences(RefImportType.Import))
                                                .AddReferences(RefImportManager.CompileMetadataReferences())
                                                .AddReferences("Microsoft.CSharp")
                                ,
                    globalsType: typeof(ScriptArgs));
        }
    }
    #endregion
}
