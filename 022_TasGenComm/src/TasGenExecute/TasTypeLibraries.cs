/*
 * Finds the folder of an installed local COM server for a TasExtension, and the path of the
 * interop assembly in that folder. GetInteropPath picks the DLL name, GetTasDLLPath maps the
 * extension to a fixed class ID, and getTasExeDir reads that class's LocalServer32 entry from the
 * machine registry. Both switches throw NotImplementedException for an extension without a case.
 */
using System;
using Microsoft.Win32;
using System.IO;

namespace TasGenExecute
{
    public static class TasTypeLibraries
    {
        public static string GetTasDLLPath(TasGenComm.TasFiles.TasExtension ext)
        {
            var guid = getTasLibID(ext);
            return getTasExeDir(guid);
        }

        private static Guid getTasLibID(TasGenComm.TasFiles.TasExtension ext)
        {
            switch (ext)
            {
                case TasGenComm.TasFiles.TasExtension.T3D:
                    return new Guid("C65A02B9-C991-483C-B8C7-6436F5A324FB");
                case TasGenComm.TasFiles.TasExtension.TBD:
                    return new Guid("44A45861-93D5-4B11-BE68-4A5971362E31");
                case TasGenComm.TasFiles.TasExtension.TPD:
                    return new Guid("49C41EA2-E21E-4709-8D5B-502808B2237E");
                case TasGenComm.TasFiles.TasExtension.TSD:
                    return new Guid("661E4985-C669-4E64-BEED-67B8DF91C8B1");
                case TasGenComm.TasFiles.TasExtension.GALDAVIA:
                    return new Guid("301A35CE-1B72-4173-858F-1F534786168A");
            }

            throw new NotImplementedException();
        }

        static string getTasExeDir(Guid clsid)
        {
            RegistryView view;

            // Picks the registry view that matches the process bitness, so a 32-bit process reads
            // the 32-bit branch and a 64-bit process reads the 64-bit branch.
            if (Environment.Is64BitProcess)
            {
                view = RegistryView.Registry64;
            }

            else
            {
                view = RegistryView.Registry32;
            }

            var system = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, view);
            // A missing key (server not installed) gives an empty folder, so the interop is then
            // looked for in the current folder and left out of the references when absent.
            var clskey = system.OpenSubKey(@"SOFTWARE\Classes\CLSID\{" + clsid + @"}\LocalServer32");
            if (clskey == null) return string.Empty;
            // The key's default value holds the server path. Quotes are stripped so GetFullPath
            // gets a plain path, e.g. "C:\App\srv.exe" becomes C:\App\srv.exe, and the returned
            // folder is C:\App.
            var exePath = clskey.GetValue("").ToString().Replace("\"", "");
            return Path.GetDirectoryName(Path.GetFullPath(exePath));
        }

        public static string GetInteropPath(TasGenComm.TasFiles.TasExtension ext)
        {
            string dllName = null;

            switch (ext)
            {
                case TasGenComm.TasFiles.TasExtension.T3D:
                    dllName = "Interop.TAS3D.dll";
                    break;
                case TasGenComm.TasFiles.TasExtension.TBD:
                    dllName = "Interop.TBD.dll";
                    break;
                case TasGenComm.TasFiles.TasExtension.TPD:
                    dllName = "Interop.TPD.dll";
                    break;
                case TasGenComm.TasFiles.TasExtension.TSD:
                    dllName = "Interop.TSD.dll";
                    break;
                case TasGenComm.TasFiles.TasExtension.GALDAVIA:
                    dllName = "Interop.GALDAVIA.dll";
                    break;
                default:
                    throw new NotImplementedException();
            }
            // Example: if GetTasDLLPath returns C:\App, TBD gives C:\App\Interop.TBD.dll. An empty
            // folder leaves just the DLL name, which GetFullPath resolves against the working
            // directory.
            return Path.GetFullPath(Path.Combine(GetTasDLLPath(ext), dllName));
        }
    }
}
