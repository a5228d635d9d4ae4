/*
 * Wraps one file path and reads or overwrites that file's whole text, letting any System.IO
 * exception reach the caller.
 */
using System.IO;

namespace TasGenOpt
{
    public class AppTextFile
    {
        private string _path;

        public AppTextFile(string path)
        {
            _path = path;
        }

        public string Load()
        {
            return File.ReadAllText(_path);
        }

        public void Save(string content)
        {
            File.WriteAllText(_path, content);
        }
    }
}
