/*
 * Windows Forms tab control that hosts the WPF scripting control and ties it to a project.
 * LinkToTasFileManager passes the file manager on to the hosted control, makes sure the script
 * file exists in the project folder, and keeps that file as an AppTextFile.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows;
using System.Windows.Forms;
using TasGenComm;
using TasGenComm.TasFiles;
using TasGenOpt.TabControls.tcTasFiles;

namespace TasGenOpt.TabControls.tcScripting
{
    public partial class ctrlEditor2 : UserControl, iTabCtrl
    {
        AppTextFile _scriptFile;

        AppTextFile _scritpingFile;
        TasFileManager _tasFileManager;

        public ctrlEditor2()
        {
            InitializeComponent();
        }

        private void Uc1_FocusLost(string text)
        {
            _scriptFile.Save(text);
        }

        /// <summary>
        /// Stores the same AppTextFile object the caller passed, so after LinkToTasFileManager both
        /// script-file fields refer to one instance.
        /// </summary>
        public void LoadFile(ref AppTextFile file, string projDir)
        {
            this._scriptFile = file;
            var child = (ctrlScripting)elementHost1.Child;
        }

        public string AssociatedTabName()
        {
            return "tpScripting";
        }

        public void LinkToTasFileManager(TasFileManager m)
        {
            _tasFileManager = m;
            var path = m.DirectoryPath;
            var ctrl = ((ctrlScripting)elementHost1.Child);
            ctrl.LinkToTasFileManager(m);
            var settings = TasGenCommSettings.Default;
            var scriptFilePAth = Path.Combine(path, settings.ScriptFileName);
            // A missing script file is created as a copy of the embedded template resource.
            // GetManifestResourceStream returns null if no resource has that name.
            if (!File.Exists(scriptFilePAth))
            {
                //file doesnt exitsts

                using (Stream source = Assembly.GetExecutingAssembly().GetManifestResourceStream("TasGenOpt.Script1Template.txt"))
                using (FileStream dest = new FileStream(scriptFilePAth, FileMode.Create, FileAccess.Write))
                {
                    source.CopyTo(dest);
                }
            }

            _scritpingFile = new AppTextFile(scriptFilePAth);
            LoadFile(ref _scritpingFile, path);


        }
    }
}
