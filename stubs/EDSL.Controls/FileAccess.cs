// Replacement for the maker's controls library (EDSL.Controls): FileAccess, the checks the callers make before they open a document.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace EDSL.Controls
{
    /// <summary>File-in-use checks and release of document objects.</summary>
    public static class FileAccess
    {
        /// <summary>True when the file can be opened (a holder that denies sharing keeps it; other probes, readers
        /// and copies let it through); while such a holder keeps it, asks the user to retry or give up.</summary>
        public static bool TryOpenFile(string path)
        {
            return TryOpenFileReadOnly(path, false);
        }

        /// <summary>True when the file can be opened for reading; <paramref name="automated"/> gives up
        /// without asking.</summary>
        public static bool TryOpenFileReadOnly(string path, bool automated)
        {
            return TryOpen(path, System.IO.FileAccess.Read, FileShare.ReadWrite, automated);
        }

        /// <summary>True when the file exists and a holder that denies sharing keeps it.</summary>
        public static bool IsFileOpen(string path)
        {
            return IsFileOpenReadOnly(path);
        }

        /// <summary>True when the file exists and cannot even be opened for reading.</summary>
        public static bool IsFileOpenReadOnly(string path)
        {
            return File.Exists(path) && !CanOpen(path, System.IO.FileAccess.Read, FileShare.ReadWrite);
        }

        /// <summary>True when the file exists and no holder that denies sharing keeps it now.</summary>
        public static bool CheckFileOpenable(string path)
        {
            return File.Exists(path) && !IsFileOpenReadOnly(path);
        }

        /// <summary>Releases a document object; a COM object is released fully, any other object is left to the collector.</summary>
        public static void ClearCOMObject(object obj)
        {
            if (obj == null) return;
            if (Marshal.IsComObject(obj))
            {
                while (Marshal.ReleaseComObject(obj) > 0) { }
            }
        }

        /// <summary>Creates the object registered under <paramref name="progId"/>, retrying while creation fails.</summary>
        public static void Retry_ComObjectCreation(ref object obj, string progId)
        {
            object created = null;
            Retry.RetryAction(() => created = Microsoft.VisualBasic.Interaction.CreateObject(progId), 5, 100);
            obj = created;
        }

        /// <summary>The running processes of the host program's tools.</summary>
        public static List<Process> GetTasProcesses()
        {
            var list = new List<Process>();
            foreach (var p in Process.GetProcesses())
            {
                string name;
                try { name = p.ProcessName; } catch (InvalidOperationException) { continue; }
                if (name.StartsWith("Tas", StringComparison.OrdinalIgnoreCase)) list.Add(p);
            }
            return list;
        }

        private static bool TryOpen(string path, System.IO.FileAccess access, FileShare share, bool automated)
        {
            if (string.IsNullOrEmpty(path) || !File.Exists(path)) return false;
            while (!CanOpen(path, access, share))
            {
                if (automated) return false;
                if (MessageBox.Show("The file \"" + path + "\" is in use by another program." + Environment.NewLine +
                                    "Close it there and press Retry, or press Cancel.", "File in use",
                                    MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning) != DialogResult.Retry)
                    return false;
            }
            return true;
        }

        private static bool CanOpen(string path, System.IO.FileAccess access, FileShare share)
        {
            try
            {
                using (new FileStream(path, FileMode.Open, access, share)) { }
                return true;
            }
            catch (IOException) { return false; }
            catch (UnauthorizedAccessException) { return false; }
        }
    }
}
