/*
 * Runs "java -version" in a hidden process and turns its text into a JavaInfo. getJavaInfo passes
 * the output and error text from getVersionStringInfo to ParseOutput, which reads major and minor
 * numbers from the quoted version and the bit width from an "NN-Bit" phrase. An exception in
 * either parse is written to the console and leaves those fields as they were.
 */
using System;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Runtime.Serialization.Json;
using System.Text.RegularExpressions;

namespace TasGenOpt
{
    public static class JavaChecker
    {
        /// <summary>
        /// Anchored match of up to three dotted numbers and an optional capital-letter suffix:
        /// "1.8.0" fills groups 1 to 3 with 1, 8 and 0.
        /// </summary>
        static Regex pat_versionNumber = new Regex(@"^(\d+)(?:\.(\d+)(?:\.(\d+))?)?(?:[-.]([A-Z]+))?(?![\d.])$");
        static Regex pat_version_str = new Regex("version \"(.*?)\"");
        static Regex pat_architecture = new Regex(@"([\d]+)\s?-\s?Bit");

        public static JavaInfo getJavaInfo()
        {
            Tuple<string,string> responses = getVersionStringInfo();

            string standardOutput = responses.Item1;
            string errorOutput = responses.Item2;
            return ParseOutput(standardOutput, errorOutput);
        }

        public static JavaInfo ParseOutput(string standard, string error)
        {
            if (standard == null && error == null)
            {
                return null;
            }

            var info = new JavaInfo();



            // Error text takes precedence: the result keeps HasJava false and VersionMajor -1, has
            // Unknown architecture and carries the message.
            if (error != null || standard == null)
            {
                info.VersionMajor = -1;
                info.JavaArchitecture = Architecture.Unknown;
                info.TextResponse = error;
                return info;
            }

            Match match = pat_version_str.Match(standard);
            string pVersionNumber = null;
            if (match.Success && match.Groups.Count > 1) // did we find anything, and is the group well defined?
            {
                pVersionNumber = match.Groups[1].Value;
            }

            // HasJava is set once a quoted version is found, even if the numbers below fail to
            // parse.
            if (pVersionNumber != null)
            {
                info.HasJava = true;
                try
                {
                    // get rid of everything after an underscore
                    int idx = pVersionNumber.IndexOf("_");
                    // "1.8.0_251" becomes "1.8.0"; an underscore at index 0 is kept.
                    if (idx > 0)
                    {
                        pVersionNumber = pVersionNumber.Substring(0, idx);
                    }

                    match = pat_versionNumber.Match(pVersionNumber);
                    // Counts non-empty groups including group 0, so "1.8.0" gives 3, "11" gives 1
                    // and a failed match stays at -1.
                    int capturesSuccessfull = -1; // # groups captured - 1

                    foreach (var groups in match.Groups)
                    {
                        if (((Group)groups).Value != "")
                        {
                            capturesSuccessfull++;
                        }
                    }

                    // "11-EA" counts 2 through its suffix while group 2 is empty, so the minor
                    // parse throws after the major is set; "11" leaves the minor at 0.
                    if (match.Success && capturesSuccessfull >= 1)
                    {
                        info.VersionMajor = Double.Parse(match.Groups[1].Value);
                    }
                    if (match.Success && capturesSuccessfull > 1)
                    {
                        info.VersionMinor = Double.Parse(match.Groups[2].Value);
                    }
                }
                catch (Exception e)
                {
                    Console.WriteLine("Error getting java version: " + e.Message);
                }
            }

            try
            {
                match = pat_architecture.Match(standard);
                int bits = 0;
                if (match.Success && match.Groups.Count > 1) // did we find anything, and is the group well defined?
                {
                    bits = int.Parse(match.Groups[1].Value);
                }
                // Both 32 and 86 mean x86; no match leaves bits at 0, giving Unknown, and a number
                // too large for int throws and is caught below.
                if (bits == 32 || bits == 86)
                {
                    info.JavaArchitecture = Architecture.x86;
                }
                else if (bits == 64)
                {
                    info.JavaArchitecture = Architecture.x64;
                }
                else
                {
                    info.JavaArchitecture = Architecture.Unknown;
                }
            }
            catch (Exception e)
            {
                Console.WriteLine("Error trying to get java architecture: " + e.Message);
            }

            info.TextResponse = standard;
            return info;
        }

        /// <summary>
        /// If java can't be started, the exception message is returned as the second item and the
        /// output stays null.
        /// </summary>
        private static Tuple<string,string> getVersionStringInfo()
        {
            string standardOutput = null;
            string errorOutput = null;

            try
            {
                Process proc = new Process();
                proc.StartInfo.FileName = "java";
                proc.StartInfo.Arguments = "-version";
                proc.StartInfo.UseShellExecute = false;
                proc.StartInfo.RedirectStandardOutput = true;
                proc.StartInfo.RedirectStandardError = true;
                proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                proc.StartInfo.CreateNoWindow = true;

                proc.Start();
                standardOutput = proc.StandardOutput.ReadToEnd();
                // java -version prints to standard error, so that text is appended after a space
                // and searched together with the output.
                standardOutput += " " + proc.StandardError.ReadToEnd();
            }
            catch (Exception e)
            {
                errorOutput = e.Message;
            }

            return new Tuple<string, string>(standardOutput,errorOutput);
        }
    }
}
