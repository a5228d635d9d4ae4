/*
 * Keeps a model path string and opens the main form modally with this object as its App; Close
 * ends the whole process.
 */
using System;

namespace DOE_INP_Converter
{
    public class DOEApp
    {
        string T3DModelPath = "";

        public DOEApp()
        {

        }
        public void Set3DPath(string s)
        {
            T3DModelPath = s;
        }
        public string Get3DPath()
        {
            return T3DModelPath;
        }
        public void RunDOEToolFrom3D()
        {
            // ShowDialog blocks until the form is closed.
            new MainForm(true) { App = this }.ShowDialog();
        }
        public void Close()
        {
            Environment.Exit(0);
        }
        public bool CheckAppResponding()
        {
            return true;
        }

    }
}
