/*
 * Acts as the globals object for scripts built by csScriptFactory, so script code reads these
 * fields by bare name.
 */
using System.Collections.Generic;

namespace TasGenComm
{
    public class ScriptArgs
    {
        public const string hello = "hello, world!";
        public TasGenComm.TasFiles.TasFileManager TasFiles;
        public Dictionary<string, TasVariable> Variables;
        public double Misc;
    }
}
