/*
 * Gives each caller a new, empty folder under the system temp path, named tgc_ plus a fresh GUID
 * so that no two calls share a folder.
 */
using System;
using System.IO;

namespace TasGenComm.Tests
{
    static class TestDir
    {
        public static string Make()
        {
            string d = Path.Combine(Path.GetTempPath(), "tgc_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(d);
            return d;
        }
    }
}
