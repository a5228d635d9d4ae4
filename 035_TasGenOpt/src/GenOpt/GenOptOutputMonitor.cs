/*
 * Watches a project directory tree for changes to .txt files and turns them into events. Each
 * write to the configured GenOpt output file causes the whole file to be read again, and each row
 * not seen before is raised through NewResult. A .txt file whose relative path contains "Error" is
 * read whole and raised through NewErrorMessage, together with the run number taken from its
 * folder name and the variables saved in that folder. Nothing is reported until StartMonitoring
 * runs, and file reads are retried while another process holds the file. Rows already reported are
 * remembered by UUID for the life of the object, so stopping and restarting does not report them
 * again.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.IO;
using System.Threading;
using TasGenOpt.Properties;
using TasGenComm;

namespace TasGenOpt.GenOpt
{
    /// <summary>
    /// Payload of NewErrorMessage: the error file's lines joined into one string, the run number
    /// parsed from its folder (0 outside a tmp-genopt-run folder), and the variables read from that
    /// folder, which is null when no variable file exists there.
    /// </summary>
    public class ErrorMessageEventArgs
    {
        public String Message;
        public int SimulationNumber;
        public List<TasVariable> Variables;

        public ErrorMessageEventArgs(String message, int simulationNumber, List<TasVariable> variables)
        {
            Message = message; SimulationNumber = simulationNumber; Variables = variables;
        }
    }
    public class GenOptOutputMonitor
    {
        public delegate void NewResultEventHandler(GenOptOutputRow Result);
        /// <summary>
        /// Raised once for each newly seen row, on the watcher's worker thread rather than the UI
        /// thread.
        /// </summary>
        public event NewResultEventHandler NewResult;

        public delegate void NewErrorMessageEventHandler(ErrorMessageEventArgs args);
        /// <summary>
        /// Raised on the watcher's worker thread, and only when the error file holds some text.
        /// </summary>
        public event NewErrorMessageEventHandler NewErrorMessage;

        private String _projectDirectory;
        /// <summary>
        /// Every row reported so far, keyed by UUID. It is created on the first parse and only ever
        /// added to, which is how ParseFile tells new rows from old ones.
        /// </summary>
        Dictionary<int, GenOptOutputRow> _genOptOutput;
        readonly object _parseLock = new object();

        FileSystemWatcher _watcher;
        TasGenCommSettings _settings = TasGenCommSettings.Default;

        private String OutputFilePath
        {
            get
            {
                return System.IO.Path.Combine(this._projectDirectory, this._settings.GenOptOutputFileName);
            }
        }

        /// <summary>
        /// Captures the digits after "tmp-genopt-run-" in a folder name, e.g. tmp-genopt-run-12
        /// gives 12.
        /// </summary>
        Regex _errFolderPattern = new Regex(@"tmp-genopt-run-([0-9]*)");
        public GenOptOutputMonitor(String ProjectDirectory)
        {
            _projectDirectory = ProjectDirectory;
        }

        public void StartMonitoring()
        {
            _watcher = new FileSystemWatcher(_projectDirectory);
            _watcher.NotifyFilter = NotifyFilters.LastWrite
                                     | NotifyFilters.FileName
                                     | NotifyFilters.LastAccess;

            // Only watch text files.
            _watcher.Filter = "*.txt";

            // Add event handlers.
            _watcher.Changed += FileChangedOrCreated;
            _watcher.Created += FileChangedOrCreated;


            // Begin watching.
            _watcher.EnableRaisingEvents = true;
            // Subdirectories are included so that error files written inside per-run folders are
            // seen; e.Name then holds the path relative to the project directory.
            _watcher.IncludeSubdirectories = true;

        }

        public void StopMonitoring()
        {
            if (_watcher == null) { return; }

            // Turning off event raising stops further callbacks. The dictionary of seen rows is
            // kept, so a later StartMonitoring skips rows already reported.
            _watcher.EnableRaisingEvents = false;

            _watcher = null;
        }

        private void FileChangedOrCreated(object sender, FileSystemEventArgs e)
        {
            Console.WriteLine(e.FullPath);
            // Name is relative to the watched directory, so only the output file at the top level
            // matches, not a file of the same name in a subfolder.
            if (e.Name == _settings.GenOptOutputFileName)
            {
                // Notices can come on several threads at once: one parse at a time keeps each row reported once.
                lock (_parseLock) { ParseFile(OutputFilePath); }
            }

            // Any .txt file whose relative path contains "Error", in its file name or a folder
            // name, is treated as an error report. Both checks run, so one file can match both.
            if(e.Name.Contains("Error"))
            {
                ParseErrorFile(e.FullPath);
            }
        }

        private void ParseErrorFile(string fullPath)
        {
            string[] text = WriteSafeReadAllLines(fullPath);
            // A null result means the file stayed unreadable through every retry; the change is
            // then dropped and no event is raised.
            if (text == null) { return; }

            // All lines are joined with no separator, so a file holding the lines "a" and "b"
            // yields "ab".
            String firstLine = string.Join("",text);
            DirectoryInfo dirInfo = null;
            int simulationNumber = 0;
            List<TasVariable> variables =null;
            dirInfo = Directory.GetParent(fullPath);
            if (fullPath.Contains("tmp-genopt-run"))
            {
                // The run number comes from the parent folder's name; files outside such folders
                // keep simulation number 0.
                String simulationNumberS = _errFolderPattern.Match(dirInfo?.Name)?.Groups[1]?.Value;
                if (simulationNumberS != null)
                {
                    simulationNumber = int.Parse(simulationNumberS);
                }
            }

            if (dirInfo != null)
            {
                // The variable file is looked for in the same folder as the error file, so each
                // error is paired with the variable values of that run's folder.
                String variableFilePath = Path.Combine(dirInfo.FullName, this._settings.VariableFileName);
                if (variableFilePath != null && File.Exists(variableFilePath))
                {
                    variables = TasVariableIO.ReadVariables(variableFilePath);
                }
            }

            if (firstLine != "" && firstLine != null)
            {
                ErrorMessageEventArgs args = new ErrorMessageEventArgs(firstLine,simulationNumber,variables);
                NewErrorMessage?.Invoke(args);
            }
        }

        private void ParseFile(String path)
        {
            // A null result means the file could not be opened after all retries, and this change
            // notification is dropped.
            string[] text = WriteSafeReadAllLines(path);
            if (text == null) { return; }

            //Get the variable indexes.
            Dictionary<string, int> tmpDictionary = getVariableIndexes(text);

            //Iterate over each line, parsing data.
            foreach (String line in text.Reverse())
            {
                // Lines are walked from the end, so the newest rows come first. The walk stops at
                // the first line Create rejects (returns null) or at the first UUID already
                // stored, so after the first parse only rows appended since then are raised.
                // Example: if the last three rows have UUIDs 7, 8 and 9 and 7 was seen before, 9
                // and then 8 are raised and the walk stops.
                GenOptOutputRow newRow = GenOptOutputRow.Create(line,tmpDictionary);
                if(newRow == null) { return; }

                //Avoid duplicate events being added on change notifications
                if(this._genOptOutput == null)
                {
                    _genOptOutput = new Dictionary<int, GenOptOutputRow>();
                }
                if(_genOptOutput.ContainsKey(newRow.UUID)) { return; }
                _genOptOutput.Add(newRow.UUID, newRow);

                this.NewResult?.Invoke(newRow);
            }
        }
        
        private Dictionary<String, int> getVariableIndexes(String[] text)
        {
            // A file with fewer than 20 lines gives null, which is passed on to
            // GenOptOutputRow.Create as the index map.
            if(text.Length <= 19) { return null; }
            Dictionary<String, int> tmpDictionary = new Dictionary<string, int>();
            // The line at index 19 is split on tabs, and each field from index 5 onward maps to
            // its column position. For example, the fields a,b,c,d,e,x1,x2 give {x1:5, x2:6}. A
            // repeated name makes Add throw.
            String[] variableSplit = text[19].Split('\t');
            for (int i = 5; i < variableSplit.Length; i++)
            {
                tmpDictionary.Add(variableSplit[i], i);
            }
            return tmpDictionary;
        }

        /// <summary>
        /// Opens the file with FileShare.ReadWrite, so it can be read while another process still
        /// has it open for writing. Any failure is retried up to 50 times, 100 ms apart (about 5 s
        /// in all), before the method gives up and returns null. An empty file gives an empty
        /// array, not null.
        /// </summary>
        public String[] WriteSafeReadAllLines(String path)
        {
            int count = 0;
            while(count < 50) 
            {
                try
                {
                    using (var csv = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    using (var sr = new StreamReader(csv))
                    {
                        List<String> values = new List<string>();
                        while (!sr.EndOfStream)
                        {
                            values.Add(sr.ReadLine());
                        }
                        return values.ToArray();
                    }
                    
                }
                catch(Exception)
                {
                    Thread.Sleep(100);
                    count++;
                }
            }
            return null;
        }

    }
}
