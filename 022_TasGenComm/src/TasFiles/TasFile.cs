/*
 * Pairs a file path with its TasExtension type and a selection flag; the path-only constructor
 * derives the type from the file's extension.
 */
using System;
using System.IO;

namespace TasGenComm.TasFiles
{
    public class TasFile
    {
        private TasExtension _type;
        private string _fullPath;
        

        public bool IsSelected { get; set; }

        /// <summary>
        /// Leaves FullPath null, so FileName returns null until FullPath is set.
        /// </summary>
        public TasFile(TasExtension Type)
        {
            _type = Type;
        }

        public TasFile(TasExtension Type, string FullPath) : this(Type)
        {
            _fullPath = FullPath;
        }

        public TasFile(string FullPath)
        {
            string ext = Path.GetExtension(FullPath);
            _fullPath = FullPath;

            // Example: C:\x\model.tbd gives .tbd, then TBD, which Enum.Parse matches. A path with
            // no extension, or with one that has no enum member, makes Enum.Parse throw.
            ext = ext.Replace(".", "").ToUpper();

            _type = (TasExtension)Enum.Parse(typeof(TasExtension), ext);
        }

        public TasExtension TasFileType
        {
            get
            {
                return _type;
            }
        }

        public string FullPath
        {
            get
            {
                return _fullPath;
            }

            set
            {
                _fullPath = value;
            }
        }


        public string FileName
        {
            get
            {
                return Path.GetFileName(_fullPath);
            }
        }


    }
}
