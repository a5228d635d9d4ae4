/*
 * Detects an unclean previous exit through a CleanShutdown value under the current user's registry
 * key and, when it finds one, deletes leftover *.t3dWZD files on a low-priority background thread.
 * get() returns the single instance. Construction reads the flag, starts cleanup if needed and
 * then writes 0, so a run reads as unclean until Terminate writes 1. Terminate stops a cleanup
 * thread that is still running and marks the exit clean; the finalizer calls it as well.
 */
using System;

using Microsoft.Win32;

using System.IO;
using System.Threading;

//This class deletes leftover results files after an unclean shutdown
namespace DaylightAnalysisWizard
{
    public class UnexpectedShutdownManager
    {
        /// <summary>
        /// Set when the registry subkey cannot be created; from then on writeKey does nothing for
        /// this instance.
        /// </summary>
        private bool accessError = false;
        private Thread deleterThread;


        private static UnexpectedShutdownManager manager;
        /// <summary>
        /// The first call creates the instance, which runs the registry check and may start file
        /// cleanup.
        /// </summary>
        public static UnexpectedShutdownManager get()
        {
            if (manager == null)
            {
                manager = new UnexpectedShutdownManager();
            }

            return manager;
        }
        private UnexpectedShutdownManager()
        {
            // A missing value, or any value other than 1, counts as an unclean shutdown.
            if (!readkey())
            {
                //We had an unclean shutdown
                deleterThread = new Thread(cleanFiles);
                deleterThread.Priority = ThreadPriority.Lowest;
                deleterThread.Start();
            }
            //New key always indicates unsafe shutdown
            writeKey(false);
        }

        private Boolean readkey()
        {
            // With a null default, Registry.GetValue returns null both when the key is missing and
            // when the value is missing.
            Object value = Registry.GetValue(@"HKEY_CURRENT_USER\SOFTWARE\EDSL\DaylightWizard", "CleanShutdown", null);

            if (value == null)
            {
                // If subkey not found, create it.
                try
                {
                    Registry.CurrentUser.CreateSubKey(@"SOFTWARE\EDSL\DaylightWizard\", RegistryKeyPermissionCheck.ReadWriteSubTree);
                }
                catch (Exception e)
                {
                    Console.WriteLine(e);
                    accessError = true;
                }
                // A first run with no value yet is treated as unclean, so cleanup runs then too.
                return false;
            }

            // The cast assumes a DWORD; writeKey stores an int, which SetValue writes as a DWORD.
            return ((int)value == 1) ? true : false;
        }

        private void writeKey(Boolean value)
        {
            if (accessError)
            {
                return;
            }
            int intVal;
            if (value)
            {
                intVal = 1;
            }
            else
            {
                intVal = 0;
            }
            Registry.SetValue(@"HKEY_CURRENT_USER\SOFTWARE\EDSL\DaylightWizard", "CleanShutdown", intVal);
        }

        private void cleanFiles()
        {
            SolvaVan.RegistryEDSL reg = new SolvaVan.RegistryEDSL("DaylightWizard");
            String[] leftoverFiles;
            try
            {
                // Uses the wizard's TemporaryDirectory setting with the system temp path as the
                // fallback; GetFiles searches only the top level of that folder.
                leftoverFiles = Directory.GetFiles(reg.CurrentUser.ReadValueStr("TemporaryDirectory", Path.GetTempPath()), "*.t3dWZD");
            }
            catch (Exception)
            {
                return; //Can't access temp location. Just ignore and move on.
            }

            foreach (String curFile in leftoverFiles)
            {
                try
                {
                    // A file that cannot be deleted is logged and skipped, so the remaining files
                    // are still tried.
                    File.Delete(curFile);
                }
                catch (Exception e)
                {
                    Console.WriteLine(e);
                }
            }
        }
        ~UnexpectedShutdownManager()
        {
            Terminate();
        }

        /// <summary>
        /// Marks the shutdown clean, so the next start skips cleanup unless the registry subkey
        /// could not be created.
        /// </summary>
        public void Terminate() {
            if (deleterThread != null && deleterThread.IsAlive)
            {
                deleterThread.Abort();
            }
            writeKey(true);
        }
    }
}
