/*
 * Loads a C# script from a project folder, compiles it, and runs it with the project's TAS files
 * and variables, reporting progress and results. Main takes the project folder from its first
 * argument and opens one appending log per message category through setupStreams. It registers
 * closeStreams for process exit, so the shared writer dictionaries are flushed at shutdown. Every
 * message goes through WriteMessage, which stamps it into its category's log and echoes it to the
 * console. Runtime failures are reduced to a line number pulled from the inner exception's stack
 * trace.
 */
using Microsoft.CodeAnalysis.Scripting;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Threading;
using TasGenComm;
using TasGenComm.TasFiles;
namespace TasGenExecute
{
    class Program
    {
        /// <summary>
        /// Keyed by message category and filled by setupStreams, then read by WriteMessage and
        /// closeStreams; a category whose file could not be opened on any retry has no entry.
        /// </summary>
        static Dictionary<OutputMessageType, FileStream> _fileStreams;
        static Dictionary<OutputMessageType, StreamWriter> _streamWriters;
        private static TasGenCommSettings _settings;
        private static string _projectDirectory;

        /// <summary>
        /// Folder of the running assembly, taken from its code base URI with escapes such as %20
        /// decoded.
        /// </summary>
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
        /// The process working folder; the log files are created here, not in the project folder.
        /// </summary>
        public static string CurrentDirectory
        {
            get
            {
                return Directory.GetCurrentDirectory();
            }
        }

        static void Main(string[] args)
        {
            //If project directory is passed, use the project directory - else use the execution directory.
            if (args.Length != 0)
            {
                // The project folder holds the script file and is the root for the TAS file
                // manager.
                _projectDirectory = args[0];
            }
            else
            {
                _projectDirectory = Directory.GetCurrentDirectory();
            }
            _settings = TasGenCommSettings.Default;
            //Setup streams for later writing.
            setupStreams();
            // Registered after setupStreams, because the handler reads both dictionaries.
            AppDomain.CurrentDomain.ProcessExit += CurrentDomain_ProcessExit;

            //Setup file to run
            _settings = TasGenCommSettings.Default;

            string scriptFilePath = Path.Combine(_projectDirectory, _settings.ScriptFileName);
            if (!File.Exists(scriptFilePath))
            {
                throw new IOException($"Script file cannot be found at {scriptFilePath}");
            }
            //Read Script - modify slightly to accept output of ScriptOutput
            Script generate = csScriptFactory.CreateCSSCript(File.ReadAllText(scriptFilePath)
                + "\r\nScriptOutput.Instance"
            );
            //Compile the script
            try
            {
                WriteMessage("Attempting Compilation.", OutputMessageType.Info);
                generate.Compile();
                WriteMessage("Compilation Successful.", OutputMessageType.Info);
            }
            catch (Exception e)
            {
                // Compilation failures are only logged; control still reaches the run step below,
                // whose own catch blocks report any further error.
                WriteMessage(e.Message, OutputMessageType.Error);
                if (e.InnerException != null)
                {
                    WriteMessage(e.InnerException.Message, OutputMessageType.Error);
                    if (e.InnerException.StackTrace != null)
                        WriteMessage(e.InnerException.StackTrace.ToString(), OutputMessageType.Error);
                }
            }

            #region Setup Tas Arguments
            // ScriptArgs is the globals object handed to RunAsync, so the script sees TasFiles and
            // Variables as top-level names.
            ScriptArgs sArgs = new ScriptArgs();
            sArgs.TasFiles = new TasFileManager(_projectDirectory);
            
            // The variable file comes from the current directory, not the project folder.
            // ToDictionary throws on a repeated variable name, and that happens outside any try
            // block. A missing variable file leaves Variables null.
            Dictionary<string, TasVariable> variableMap = TasVariableIO.ReadVariables(
                Path.Combine(Directory.GetCurrentDirectory(),
                TasGenCommSettings.Default.VariableFileName))
                ?.ToDictionary(g => g.VariableName, g=> g
            );
            sArgs.Variables = variableMap;

            #endregion

            //Execute compiled script, catch compilation errors.
            try
            {
                WriteMessage("Attempting to run script...", OutputMessageType.Info);
                // The script text was given a trailing ScriptOutput.Instance expression, so that
                // object is the ReturnValue; the as cast yields null for any other type.
                var result = generate.RunAsync(sArgs).Result.ReturnValue as ScriptOutput;
                WriteMessage(result.ToString(), OutputMessageType.Output);
                WriteMessage("Execution Sucessful!", OutputMessageType.Info);
            }
            catch (CompilationErrorException cE)
            {
                // Each compiler diagnostic is logged on its own line.
                WriteMessage(string.Join(Environment.NewLine, cE.Diagnostics), OutputMessageType.Error);
            }
            catch (Exception e) {

                // Blocking on .Result wraps script exceptions in an AggregateException, so the
                // inner exception carries the script's own message and trace.
                if (e.InnerException != null)
                {
                    // Stays -1 when no line can be found, and is printed that way.
                    int _lineNumber = -1;
                    if(e.StackTrace != null)
                    {
                        _lineNumber = extractLineNumberFromStackTrace(e.InnerException.StackTrace);
                    }
                    WriteMessage($"Error: (Line {_lineNumber}) -> \"{e.InnerException?.Message}\"", OutputMessageType.Error);
                }
                else
                {
                    WriteMessage($"Failed to execute script: " + e.Message, OutputMessageType.Error);
                }
            }
        }

        /// <summary>
        /// Returns the number after the first "line " in the trace, or -1 when none parses. With no
        /// match, Groups[1].Value is empty, so TryParse fails and -1 is returned. A null trace
        /// makes Match throw, which the catch turns into -1.
        /// </summary>
        private static int extractLineNumberFromStackTrace(string trace)
        {
            try
            {
                Regex regex = new Regex("line ([0-9]*)");
                Match match = regex.Match(trace);
                string match_lineNumber = null;
                if (match.Groups.Count > 0)//Grab new string from matched group
                {
                    match_lineNumber = match.Groups[1].Value;
                }
                int outValue = 0;
                if (Int32.TryParse(match_lineNumber, out outValue)) return outValue;
                return -1;
            }
            catch (Exception)
            {
                // Breaks into an attached debugger before falling back to -1.
                if (Debugger.IsAttached) Debugger.Break();
                return -1;
            }
        }

        /// <summary>
        /// Writes a timestamped line to the category's log and a category-prefixed line to the
        /// console, flushing after each message so it reaches the file at once. A category with no
        /// writer prints a notice instead of the message.
        /// </summary>
        private static void WriteMessage(string message, OutputMessageType type)
        {
            if (!_streamWriters.ContainsKey(type))
            {
                Console.WriteLine("Message not being written to output streams: files probably in use.");
                return;
            }
            StreamWriter sW = _streamWriters[type];
            if (sW == null) return;

            sW.WriteLine(DateTime.Now.ToString() + "::" + message);
            Console.WriteLine(type.ToString() + "::" + message);
            sW.Flush();
        }

        /// <summary>
        /// Opens a "&lt;Category&gt;.txt" file in append mode in the working folder for every
        /// category, for example Error.txt. An IOException, such as the file being held by another
        /// process, causes a random 0–500 ms wait and another attempt. After 20 failed attempts
        /// that category is skipped and gets no dictionary entries.
        /// </summary>
        private static void setupStreams()
        {
            _fileStreams = new Dictionary<OutputMessageType, FileStream>();
            _streamWriters = new Dictionary<OutputMessageType, StreamWriter>();

            foreach (OutputMessageType type in Enum.GetValues(typeof(OutputMessageType)))
            {
                bool doContinue = true;
                int retries = 0;
                while (doContinue)
                {
                    try
                    {
                        _fileStreams.Add(type, new FileStream(Path.Combine(CurrentDirectory, type.ToString() + ".txt"),
                            FileMode.Append));
                        _streamWriters.Add(type, new StreamWriter(_fileStreams[type]));

                        doContinue = false;
                    }
                    catch (IOException)
                    {
                        Random r = new Random();

                        Console.WriteLine("File in use. Will retry up to 10 times.");
                        System.Threading.Thread.Sleep((int)(r.NextDouble() * 500));
                        retries++;
                    }
                    if (retries > 19) break;
                }
            }
        }

        /// <summary>
        /// Runs when the process exits normally and closes all logs.
        /// </summary>
        private static void CurrentDomain_ProcessExit(object sender, EventArgs e)
        {
            closeStreams();
        }

        private static void closeStreams()
        {
            // Each writer is flushed before closing so its buffered text reaches the file.
            foreach (StreamWriter s in _streamWriters.Values)
            {
                s.Flush();
                s.Close();
            }
            foreach (FileStream s in _fileStreams.Values)
            {
                s.Flush();
                s.Close();
            }
        }
    }
}
