using System;
using System.IO;
using System.Threading;

namespace DaylightAnalysis
{
    /// <summary>
    /// Holds an exclusive handle on a file so other openers fail until Unlock is called.
    /// </summary>
    class TFile
    {
        FileStream stream;
        string fpath = "";

        /// <summary>
        /// Constructor that assigns the FilePath property value.
        /// </summary>
        public TFile(string FilePath)
        {
            fpath = FilePath;
        }

        /// <summary>
        /// This function will open and maintain a FileStream
        /// object such that no other thread can access the
        /// file. Run Unlock() to free it.
        /// </summary>
        public void Lock()
        {
            // Failure is only logged to the console; the file then stays unlocked and the caller
            // is not told.
            try { stream = new FileStream(fpath, 
            FileMode.Open, FileAccess.Read, FileShare.None); }
            catch (Exception e) { Console.WriteLine(e.ToString()); }
        }

        /// <summary>
        /// This will reverse Lock(), allowing other threads
        /// access to the file.
        /// </summary>
        public void Unlock()
        {
            // The stream reference is not cleared, so calling Unlock again closes it again, which
            // has no effect.
            if (stream != null)
                stream.Close();
        }

        /// <summary>
        /// Path to the file.
        /// </summary>
        public string FilePath
        {
            get { return fpath; }
        }

        /// <summary>
        /// Destructor that ensures the stream is closed
        /// before the object relinquishes itself.
        /// </summary>
        ~TFile()
        {
            if (stream != null)
                stream.Close();
        }
    }
}
