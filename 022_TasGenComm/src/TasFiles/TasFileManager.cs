/*
 * Builds an index of TasFile objects found in one directory, grouped by TasExtension. The
 * constructor first adds every enum value as a key with a null list, then scans the directory and
 * hands each found file to addFile, which creates a group's list when its first file arrives.
 * getFiles returns null for an extension with no files, otherwise a dictionary keyed by file name.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using TasGenComm.TasFiles;

namespace TasGenComm.TasFiles
{
    public class TasFileManager
    {
        private Dictionary<TasExtension, List<TasFile>> _files;
        public Dictionary<TasExtension, List<TasFile>> Files { get => _files; }

        private string _directoryPath;

        public TasFileManager(string directoryPath)
        {
            _files = new Dictionary<TasExtension, List<TasFile>>();
            foreach (TasExtension ex in Enum.GetValues(typeof(TasExtension)))
            {
                // Every extension gets a key up front, so indexing by a defined extension never
                // misses; null means no files yet.
                _files.Add(ex, null);
            }
            _directoryPath = directoryPath;
            foreach (TasFile t in searchDirectory(_directoryPath))
            {
                addFile(t);
            }

        }

        public string DirectoryPath
        {
            get
            {
                return _directoryPath;
            }
            // Setting this does not rescan the directory; Files keeps what the constructor found.
            set { _directoryPath = value; }
        }

        public Dictionary<string, TasFile> getFiles(TasExtension extension)
        {
            List<TasFile> t = _files[extension];
            if (t == null)
            {
                return null;
            }
            // ToDictionary throws ArgumentException if two files in this group share a FileName.
            return t.ToDictionary(g => g.FileName, g => g);
        }

        public void addFile(TasFile tfile)
        {
            if (_files[tfile.TasFileType] == null)
            {
                _files[tfile.TasFileType] = new List<TasFile>();
            }
            _files[tfile.TasFileType].Add(tfile);
        }

        private List<TasFile> searchDirectory(string directoryPath)
        {
            List<TasFile> returnf = new List<TasFile>();
            // Only top-level files are listed, and the directory is read again for each extension.
            foreach (TasExtension ext in Enum.GetValues(typeof(TasExtension)))
            {
                // The extension is matched as the enum name, whatever its case, by the EndsWith
                // filter: a file pattern is case-sensitive here, and a Windows pattern like "*.abc"
                // can also match longer extensions such as ".abcd".
                foreach (string file in Directory.GetFiles(directoryPath).Where(s => s.EndsWith("." + ext.ToString(), StringComparison.InvariantCultureIgnoreCase)))
                {
                    returnf.Add(new TasFile(file));
                }
            }
            return returnf;


        }
    }
}
