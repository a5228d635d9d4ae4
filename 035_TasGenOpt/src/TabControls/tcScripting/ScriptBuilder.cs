/*
 * Compiles script text on a thread-pool task and returns the resulting Roslyn diagnostics wrapped
 * in a CompilationResult. ScriptOutput.Instance is appended on a new line, so the compiled script
 * ends with that expression. An exception thrown by Compile is written to the console, and Errors
 * is then an empty array.
 */
using Microsoft.CodeAnalysis;
using Microsoft.CodeAnalysis.CSharp.Scripting;
using Microsoft.CodeAnalysis.Scripting;
using Microsoft.CodeAnalysis.Scripting.Hosting;
using System;
using System.Collections.Immutable;
using System.Threading.Tasks;
using TasGenComm;

namespace TasGenOpt.TabControls.tcScripting
{
    /// <summary>
    /// A class that controls compilation of the scripts
    /// </summary>
    public class ScriptBuilder
    {
        public async Task<CompilationResult> CompileAsync(string Text, System.Threading.CancellationTokenSource t)
        {
            ImmutableArray<Diagnostic> compilationResult = ImmutableArray<Diagnostic>.Empty;
            Script script = csScriptFactory.CreateCSSCript(Text + "\r\nScriptOutput.Instance");

            Task compileTask = Task.Run(() => {
                try
                {
                    // This runs on the worker task, and the await below makes sure the value is
                    // read only after that task has finished.
                    compilationResult = script.Compile(t.Token);
                }
                catch (Exception ex)
                {
                    Console.WriteLine("Exception occured: " + ex.Message);
                }
            });

            await compileTask;

            return new CompilationResult()
            {
                Errors = compilationResult
            };
        }
    }

    public class CompilationResult
    {
        public ImmutableArray<Diagnostic> Errors;
    }
}
