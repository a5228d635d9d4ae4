/*
 * Supplies Roslyn code completion for the scripting editor. The constructor builds one ad hoc C#
 * script project that references the core libraries, the TAS interop assemblies and
 * TasGenComm.dll. getSuggestions adds the editor text to that project as a document and asks the
 * completion service for items at the caret.
 */
using System;
using System.Reflection;
using System.Collections.Immutable;
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.Completion;
using Microsoft.CodeAnalysis.CSharp;
using Microsoft.CodeAnalysis.Host.Mef;
using System.Linq;
using System.IO;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using TasGenExecute;
using TasGenComm.TasFiles;

namespace TasGenOpt.TabControls.tcScripting
{
    public class CodeCompleter
    {
        System.Composition.Hosting.CompositionHost compositionContext;
        Project _project;


        public CodeCompleter()
        {

            compositionContext = new System.Composition.Hosting.ContainerConfiguration()
                .WithAssemblies(MefHostServices.DefaultAssemblies)
                .CreateContainer();

            var host = MefHostServices.Create(compositionContext);
            var ws = new AdhocWorkspace(host, "Custom");
            // CreateFromFile reads each file, so construction fails if an interop DLL is missing
            // from its TAS type folder or if TasGenComm.dll is not beside this assembly. Script
            // mode accepts top-level statements without a class wrapper.
            _project = ws.AddProject("x", "C#")
                .WithMetadataReferences(new[]
                {
                     MetadataReference.CreateFromFile(typeof(object).Assembly.Location),

                     MetadataReference.CreateFromFile(Path.Combine(TasTypeLibraries.GetTasDLLPath(TasExtension.T3D),"Interop.TAS3D.dll")),
                     MetadataReference.CreateFromFile(Path.Combine(TasTypeLibraries.GetTasDLLPath(TasExtension.TBD),"Interop.TBD.dll")),
                     MetadataReference.CreateFromFile(Path.Combine(TasTypeLibraries.GetTasDLLPath(TasExtension.TBD),"Interop.TSD.dll")),


                    MetadataReference.CreateFromFile(Path.Combine(AssemblyDirectory.ToString(),"TasGenComm.dll")),

                     MetadataReference.CreateFromFile(typeof(object).GetTypeInfo().Assembly.Location),
                     MetadataReference.CreateFromFile(typeof(Microsoft.CSharp.RuntimeBinder.RuntimeBinderException).GetTypeInfo().Assembly.Location),
                     MetadataReference.CreateFromFile(typeof(System.Runtime.CompilerServices.DynamicAttribute).GetTypeInfo().Assembly.Location),
                     MetadataReference.CreateFromFile(typeof(System.Linq.Expressions.ExpressionType).GetTypeInfo().Assembly.Location),
                     MetadataReference.CreateFromFile(System.Reflection.Assembly.Load("mscorlib").Location),
                     MetadataReference.CreateFromFile(typeof(Microsoft.CSharp.RuntimeBinder.RuntimeBinderException).GetTypeInfo().Assembly.Location),
                     MetadataReference.CreateFromFile(typeof(Enumerable).Assembly.Location)
                })
                .WithParseOptions(new CSharpParseOptions(LanguageVersion.Default, DocumentationMode.Parse, SourceCodeKind.Script));


        }

        public static string AssemblyDirectory
        {
            get
            {
                string codeBase = Assembly.GetExecutingAssembly().CodeBase;
                UriBuilder uri = new UriBuilder(codeBase);
                string path = Uri.UnescapeDataString(uri.Path);
                return Path.GetDirectoryName(path);
            }
        }


        /// <summary>
        /// curPos is a character offset into code. The method blocks on each task's Result, so the
        /// caller waits for Roslyn to finish.
        /// </summary>
        public CompletionList getSuggestions(string code, int curPos)
        {

            if (code == "" || curPos == 0)
            {
                return null;
            }
            // Roslyn projects are immutable. AddDocument returns a document in a new snapshot and
            // leaves _project unchanged, so documents from earlier calls never accumulate.
            var doc = _project.AddDocument("d", code);

            CompletionService myService = CompletionService.GetService(doc);
            // The insertion trigger asks for items as though '.' had just been typed at curPos.
            var result = myService.GetCompletionsAsync(doc, curPos, CompletionTrigger.CreateInsertionTrigger('.')).Result;

            if (result != null && result.Items.Count() > 4)
            {
                var description = myService.GetDescriptionAsync(doc, result.Items[4]).Result;

            }

            return result;

        }
    }
}
