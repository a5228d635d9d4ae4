/*
 * Runs the optimiser as a java child process, relays each line of its standard output and error
 * through events, and signals the end of a run. RunGenOpt sets up the redirected process and
 * returns at once; lines then arrive on background reader threads. SimulationFinished fires when
 * both streams have closed, when AbortSimulation kills the run, or when start-up fails. The
 * process field is the shared state: AbortSimulation and Dispose act only while it is non-null.
 */
using System;
using System.CodeDom.Compiler;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Threading;
using TasGenComm;

namespace TasGenOpt.GenOpt
{
    public class GenOptRunner : IDisposable
    {
        /// <summary>
        /// Set by RunGenOpt; cleared after a failed start or an abort.
        /// </summary>
        Process process;
        int exitCode;
        /// <summary>
        /// Counts how many of the two redirected streams have ended; it is reset to 0 on each run
        /// and updated with Interlocked because the two handlers run on different threads.
        /// </summary>
        int closedStreams;
        TasGenCommSettings _settings = TasGenCommSettings.Default;

        #region Events

        public delegate void OutputDataRecievedEventHandler(string message);
        public delegate void ErrorDataRecievedEventHandler(string message);
        public delegate void SimulationStartedEventHandler();
        public delegate void SimulationFinishedEventHandler();

        public event OutputDataRecievedEventHandler OutputDataRecieved;
        public event ErrorDataRecievedEventHandler ErrorDataRecieved;
        public event SimulationStartedEventHandler SimulationStarted;
        public event SimulationFinishedEventHandler SimulationFinished;
        /// <summary>
        /// Set by RunGenOpt before the jar path is read, because PathToGenOptJar may copy the jar
        /// into this directory.
        /// </summary>
        string WorkingDirectory { get; set; }
        void RaiseOutputDataRecievedEvent(string message)
        {
            // The null check makes raising with no subscribers do nothing; subscribers are called
            // on the process's reader threads, not the caller's.
            if (OutputDataRecieved != null)
            {
                OutputDataRecieved(message);
            }
        }

        void RaiseErrorDataRecievedEvent(string message)
        {
            if (ErrorDataRecieved != null)
            {
                ErrorDataRecieved(message);
            }
        }



        #endregion

        /// <summary>
        /// Uses a jar next to the entry assembly if there is one. Otherwise it copies the embedded
        /// jar into the working directory and returns a bare name, which java resolves against the
        /// child's working directory.
        /// </summary>
        public string PathToGenOptJar
        {
            get
            {
                var currentPath = Path.GetDirectoryName(Assembly.GetEntryAssembly().Location);
                var pathToJar = Path.Combine(currentPath, "genopt.jar");

                if (!File.Exists(pathToJar))
                {
                    copyGenJarToDir(WorkingDirectory);
                    return "genopt.jar";
                }

                return pathToJar;
            }
        }

        private void copyGenJarToDir(string directory)
        {
            // An existing file of this name is left as it is and not overwritten.
            string fullPath = Path.Combine(directory, _settings.GenOptJarName);
            if (!File.Exists(fullPath))
            {

                // The resource name is the namespace prefix plus the configured jar name.
                using (Stream s = Assembly.GetExecutingAssembly().GetManifestResourceStream("TasGenOpt.GenOpt." + _settings.GenOptJarName))
                using (var fs = new FileStream(fullPath, FileMode.Create, FileAccess.Write))
                {
                    s.CopyTo(fs);
                    return;
                }
            }

   
        }


        public void RunGenOpt(string iniFilePath, string workingDirectory)
        {
            WorkingDirectory = workingDirectory;
            // Reset before starting so stream ends counted in an earlier run cannot trigger
            // SimulationFinished early.
            closedStreams = 0;
            if (SimulationStarted != null)
            {
                SimulationStarted();
            }
            process = new Process();

            process.StartInfo.FileName = "java";
            // Quotes keep paths with spaces intact; the class genopt.GenOpt receives the ini file
            // path as its only argument.
            process.StartInfo.Arguments = "-classpath \"" + PathToGenOptJar + "\" genopt.GenOpt \"" + iniFilePath + "\"";
            // Redirecting the output streams requires UseShellExecute to be false.
            process.StartInfo.UseShellExecute = false;
            process.StartInfo.WorkingDirectory = workingDirectory;
            process.StartInfo.RedirectStandardOutput = true;
            process.StartInfo.RedirectStandardError = true;
            // Handlers are attached before BeginOutputReadLine and BeginErrorReadLine, so every
            // line read reaches them.
            process.OutputDataReceived += Process_OutputDataReceived;
            process.ErrorDataReceived += Process_ErrorDataReceived;
            process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            process.StartInfo.CreateNoWindow = true;
            try
            {
                // A start failure is written to the console and reported as an error line,
                // followed by the finish event.
                process.Start();
            }
            catch (Exception ex)
            {
                Console.WriteLine("Error running: " +  ex.Message);
                RaiseErrorDataRecievedEvent("Error running: " + ex.Message);
                // Clearing the field makes a later AbortSimulation or Dispose do nothing.
                process = null;
                if (SimulationFinished != null)
                {
                    SimulationFinished();
                }
                return;
            }
            // Asynchronous reading starts only after a successful Start; from then on each line
            // raises the handlers below.
            process.BeginOutputReadLine();
            process.BeginErrorReadLine();
        }

        /// <summary>
        /// Aborts the simulation.
        /// </summary>
        public void AbortSimulation()
        {
            // Does nothing when no run is active or the process has already exited.
            if (process != null)
            {
                if (!process.HasExited)
                {
                    // Kill can throw if the process exits in the meantime; the exception is
                    // ignored and the process is closed anyway.
                    try
                    {
                        process.Kill();
                    }
                    catch
                    {
                    }
                    process.Close();

                    // A killed run is reported as finished right away, before the field is
                    // cleared.
                    if (SimulationFinished != null)
                    {
                        SimulationFinished();
                    }
                    process = null;
                }
            }
        }



        private void Process_Exited(object sender, EventArgs e)
        {
            if (SimulationFinished != null)
            {
                SimulationFinished();

            }
        }

        private void Process_ErrorDataReceived(object sender, DataReceivedEventArgs e)
        {
            // A null line marks the end of that stream; SimulationFinished is raised once both
            // stdout and stderr have ended.
            if (e.Data == null)
            {
                if (Interlocked.Increment(ref closedStreams) == 2 && SimulationFinished != null)
                {
                    SimulationFinished();
                }
                return;
            }
            RaiseErrorDataRecievedEvent(e.Data);

        }


        private void Process_OutputDataReceived(object sender, DataReceivedEventArgs e)
        {
            // Shares closedStreams with the error handler, so whichever stream ends second raises
            // SimulationFinished, whatever the order.
            if (e.Data == null)
            {
                if (Interlocked.Increment(ref closedStreams) == 2 && SimulationFinished != null)
                {
                    SimulationFinished();
                }
                return;
            }
            RaiseOutputDataRecievedEvent(e.Data);
        }



        /// <summary>
        /// Kills a process that is still running and leaves a null or exited one alone. Any
        /// exception, for example from a process that never started, is printed to the console
        /// rather than thrown.
        /// </summary>
        public void Dispose()
        {

            if (process == null)
            {
                return;
            }

            try
            {


                if (process.HasExited)
                {
                    return;
                }

                process.Kill();
            }
            catch (Exception ex)
            {
                Console.WriteLine("Error killing process, probably not started: " + ex.Message);
            }


        }
    }
}
