/*
 * Holds the observable collections of variables and TAS output names that the variable and output
 * controls bind to, loaded from files in a TasFileManager's directory. initialise must be called
 * with the file manager before either path property is used. It replaces both collections with new
 * instances, so code holding the previous collections keeps their old contents. The outputs file
 * is created empty if it is missing, before it is read.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using TasGenComm;
using TasGenComm.TasFiles;
using System.Windows.Controls;
using System.Windows.Shapes;

namespace TasGenOpt.TabControls.tcScripting.tcVariables
{
    public class tasVariableManager
    {
        public ObservableCollection<TasVariable> Variables { get; set; }
        /// <summary>
        /// TasOutputs stays null until initialise runs; only Variables is created by the
        /// constructor.
        /// </summary>
        public ObservableCollection<String> TasOutputs { get; set; }
        private TasFileManager _fileManager;
        private TasGenCommSettings _settings;

        private string pathVariableFile
        {
            get
            {
                return System.IO.Path.Combine(_fileManager.DirectoryPath, _settings.VariableFileName);
            }
        }

        public string pathTasOutputFile
        {
            get
            {
                return System.IO.Path.Combine(_fileManager.DirectoryPath, this._settings.TasOutputsFileName);
            }
        }

        public tasVariableManager()
        {
            Variables = new ObservableCollection<TasVariable>();
            _settings = TasGenCommSettings.Default;
        }

        public void initialise(TasFileManager m)
        {
            _fileManager = m;
            Variables = new ObservableCollection<TasVariable>();

            //read variable file
            List<TasVariable> variables = TasVariableIO.ReadVariables(pathVariableFile);
            // A null result from ReadVariables leaves the variable list empty.
            if (variables != null)
            {
                foreach (TasVariable v in variables)
                {
                    Variables.Add(v);
                }
            }


            TasOutputs = new ObservableCollection<string>();
            if (!File.Exists(pathTasOutputFile))
            {
                // File.Create returns an open stream, which is closed at once so the new empty
                // file is not left locked when it is read next.
                File.Create(pathTasOutputFile).Close();
            }

            List<String> outputs = TasVariableIO.ReadTasOutputs(pathTasOutputFile);
            if (outputs == null) { return; }
            foreach (string s in outputs)
            {
                TasOutputs.Add(s);
            }
        }
    }
}
