/*
 * Drives a DOE INP file import and holds the shared helpers it uses. ImportINPtoTas reads the file
 * into lines and parses them into PM.INP. It then processes geometry and constructions, and
 * optionally writes a Tas3D geometry file and a TBD file, merging the two when both are requested.
 * modMain.RunningAsReference decides how the helpers behave. When true, every progress call is
 * skipped and ErrorAndExit throws. When false, progress goes to theProgForm and errors show a
 * message box and end the process. Problems found during processing build up in
 * PM.INP.LogFileString, and a non-empty log triggers the log file and the warning at the end.
 */
using DOE_INP_Converter.Classes;
using DOE_INP_Converter.Properties;
using EDSL.Controls;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using TBD;

namespace DOE_INP_Converter
{
    /// <summary>
    /// Entry point for the import, plus the form references and run-mode flag that modMisc
    /// consults.
    /// </summary>
    static class modMain
    {
        /// <summary>
        /// Read only through HostedByApp and LaunchedFromTas3D, which the import reaches only when
        /// ItsATest is false.
        /// </summary>
        public static MainForm theMainForm;
        /// <summary>
        /// Target of all modMisc.Prog* calls; those calls never touch it while RunningAsReference
        /// is true.
        /// </summary>
        public static ProgressForm theProgForm;
        /// <summary>
        /// Defaults to true, so unless a caller clears it, progress updates are no-ops and
        /// ErrorAndExit throws an exception rather than showing a box and exiting.
        /// </summary>
        public static bool RunningAsReference = true;

        /// <summary>
        /// Runs the whole conversion in a fixed order: parse, geometry, constructions, then
        /// optional Tas3D, then optional TBD (internal conditions, document creation, data setup,
        /// save), then merge, log file and user messages. The geometry and construction steps take
        /// only PM, so the options they need are copied onto PM.INP first.
        /// </summary>
        public static void ImportINPtoTas(clsProjectManager PM, 
            string pathLibraries, 
            bool UseGALDAVIA, 
            string[] LLTArray, 
            float AddHtTrans,
            bool AutoFit, 
            bool BREDF, 
            bool ItsATest, 
            bool killProcess, 
            bool openTasFile,
            bool UseEPW, 
            string EPWpath)
        {
            // Set the current thread's culture in case the user is using a locale that's incompatible CAD (such as Russian)
            // Note that for the TAS add-in this is handled in Main with this line "Application.CurrentCulture = ci;"
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-GB");

            // Create the main file object
            PM.INP = new clsINPData();
            // The settings are placed on the new INP object before parsing, so that every later
            // step that receives PM can read them there.
            PM.INP.LibFolderPath = pathLibraries;
            PM.INP.AdditionalHeatTransfer = AddHtTrans;
            PM.INP.Autofit = AutoFit;

            modMisc.ProgSetStatus1(Strings.LBL_ProgressFormExtractingData);
            modMisc.ProgRefresh();

            // Extract data to array
            String[] arrLines = modData.ReadINPFileToArray(PM.PathINP);
            // The progress bar is set to 60 once file reading finishes, before parsing begins; it
            // is reset to 0 when processing starts.
            modMisc.ProgSetProgress(60);
            modMisc.ProgRefresh();
            Application.DoEvents();

            // Pass that array to the class structure
            try
            {
                // Parse failures of any kind are caught here and reported together with the inner
                // exception's text.
                modLoadDOE.DOEtoClasses(PM, arrLines);
            }
            catch (Exception ex)
            {
                string ExceptionMessage = ex.Message;
                if(ex.InnerException != null)
                {
                    ExceptionMessage += "\r\n" + ex.InnerException.Message;
                }
                // ErrorAndExit never returns normally: it either throws or ends the process. The
                // shown code ID "1124" is prefixed with "17", so the user sees 171124.
                modMisc.ErrorAndExit(PM, Strings.STR_UnrecognisedOrIllegalInput + "\r\n\r\n" + ExceptionMessage, "1124");
            }

            Application.DoEvents();

            // A file with no spaces stops the import here, because ErrorAndExit does not return,
            // so every later step can assume at least one space exists.
            if (PM.INP.Spaces.Count == 0)
            {
                modMisc.ErrorAndExit(PM, Strings.STR_DidNotFindAnySpaces, "1071");
            }

            // Having no zones is not an error: blank zones are added so the later steps still have
            // zone objects to work with.
            if (PM.INP.ZonesINP.Count == 0)
            {
                PM.INP.AddBlankZones();
            }

            // Now do the data processing
            modMisc.ProgSetStatus1(Strings.LBL_ProgressFormProcessingData);
            modMisc.ProgSetStatus2(Strings.LBL_DataProcess1of3);
            modMisc.ProgSetProgress(0);
            modMisc.ProgRefresh();
            modGeometry.ProcessGeomInputData(PM);
            Application.DoEvents();

            modMisc.ProgSetStatus2(Strings.LBL_DataProcess2of3);
            modMisc.ProgSetProgress(50);
            modMisc.ProgRefresh();
            modConstructions.ProcessBEConstructionInputData(PM);
            Application.DoEvents();

            // Stays false when DoTBD is off, so in that case no log file is written and no issues
            // warning appears, even if the log has text.
            bool IssuesEncountered = false;

            // The 3D geometry is written to PathTas3D first; if a TBD is also made, Export3DtoTBD
            // later merges that file into it.
            if (PM.DoTas3D)
            {
                modMisc.ProgSetStatus1(Strings.LBL_ProgressFormWritingTas3D);
                modTas3DFile.CreateGeometry(PM, PM.PathTas3D);
            }

            if (PM.DoTBD)
            {
                // Internal conditions are processed only on the TBD path, because a Tas3D-only run
                // never reaches the code that uses them.
                modMisc.ProgSetStatus2(Strings.LBL_DataProcess3of3);
                modMisc.ProgSetProgress(70);
                modMisc.ProgRefresh();
                modInternalConditions.ProcessICInputData(PM);
                Application.DoEvents();

                modMisc.ProgSetStatus1(Strings.LBL_ProgressFormWritingTBD);
                modMisc.ProgSetStatus2("");
                modMisc.ProgSetProgress(0);
                modMisc.ProgShowProgBar(false);
                modMisc.ProgRefresh();

                // Create the TBDClass object now, it indirectly refers to stuff that doesn't exist in the ImportINP AddIn's output precompiled methods
                PM.TBD = null;
                // PM.TBD is cleared and then built through Retry.RetryAction with the arguments 5
                // and 100. create then makes the document at PathTBD, which the later save writes
                // to.
                Retry.RetryAction(() => PM.TBD = new TBDDocumentClass(), 5, 100);
                PM.TBD.create(PM.PathTBD);
                Application.DoEvents();

                if (PM.DoTas3D)
                {
                    // When both outputs are produced, the TBD building takes PM.GUID3D, so it
                    // carries the same identifier as the 3D model before the two are merged below.
                    PM.TBD.Building.GUID = PM.GUID3D;
                }

                modMisc.ProgRefresh();
                modTBDFile.TBDDataSetup(PM, UseGALDAVIA, LLTArray, BREDF, UseEPW, EPWpath);
                Application.DoEvents();

                string TBDDescription = modMisc.FmtStr(Strings.FMT_ImportedFrom, modMisc.FileNameFromPath(PM.PathINP));

                // Any text added by AddCommentToLogFile during processing counts as an issue. The
                // description then points the user to the log, and the log file and warning are
                // produced further down.
                IssuesEncountered = (!string.IsNullOrEmpty(PM.INP.LogFileString));
                if (IssuesEncountered)
                {
                    TBDDescription += "\r\n" + Strings.STR_SeeLogFile;
                }

                PM.Bldg().description = TBDDescription;
                PM.Bldg().maxBuildingAltitude = PM.INP.BuildingHeight;
                Application.DoEvents();

                modMisc.ProgRefresh();

                PM.TBD.save();
                PM.TBD.close();
                // With killProcess, the COM object is released explicitly. Otherwise the reference
                // is simply dropped, unless the 3D merge below still needs PM.TBD.
                if (killProcess)
                {
                    EDSL.Controls.FileAccess.ClearCOMObject(PM.TBD);
                }
                else
                {
                    if (!PM.DoTas3D)
                        PM.TBD = null; // We can still use TBD if we are exporting 3D model
                }
                Application.DoEvents();

                modMisc.ProgSetProgress(100);
                modMisc.ProgSetStatus2("");

                // Combine the 3D and TBD outputs to give the final file
                if (PM.DoTas3D)
                {
                    modMisc.ProgSetStatus1(Strings.LBL_ProgressFormMergingData);
                    // The merge works on the saved files by path, which is why the TBD is saved
                    // and closed above. AssignTBDICsConstructions then runs on the merged file.
                    modTas3DFile.Export3DtoTBD(PM.PathTas3D, PM.PathTBD);
                    modTBDFile.AssignTBDICsConstructions(PM, PM.PathTBD);
                }
            }

            if (IssuesEncountered)
            {
                // The log path comes from PathTBD, so it sits beside the TBD output.
                OutputLogFile(PM.PathTBD, PM.INP.LogFileString);
            }

            // A test run skips every dialog, form close, file launch and exit, so control returns
            // to the caller after the files are written.
            if (!ItsATest)
            {
                if (IssuesEncountered)
                {
                    modMisc.MsgBox(Strings.STR_IssuesEncountered, MessageBoxIcon.Warning, Strings.LBL_INPConversionWizard);
                }
                modMisc.ProgSetStatus1(Strings.LBL_ImportComplete);
                modMisc.MsgBox(Strings.STR_FileImportCompletedSuccessfully, MessageBoxIcon.Asterisk, Strings.LBL_INPConversionWizard);
                // When hosted by an app, only the progress form is closed and the process keeps
                // running. Otherwise the output may be opened, and Environment.Exit(0) ends the
                // process.
                if (HostedByApp())
                {
                    theProgForm.Close();
                }
                else
                {
                    if (openTasFile)
                    {
                        if (LaunchedFromTas3D())
                        {
                            // By closing TBD in Tas3D before finishing the process and opening our file via Process.Start, we can be sure the file is not still open and cause sharing violations
                            // Now we open the file ourselves, but should get a message box to physically warn the user about the fact TBD will open
                            // Also by doing it via the messagebox, we can be sure the user has seen this and doesn't shut us down while the file is being written.
                            modMisc.MsgBox(Strings.STR_Tas3DWillNowOpen, MessageBoxIcon.Asterisk, Strings.LBL_INPConversionWizard);
                        }
                        // The 3D file is preferred when one was made, because the merged result
                        // was exported from it.
                        if (PM.DoTas3D)
                        {
                            Process.Start(PM.PathTas3D);
                        }
                        else
                        {
                            Process.Start(PM.PathTBD);
                        }
                    }
                    Environment.Exit(0);
                }
            }
        }

        // The window is read in methods of their own: a method naming its members is compiled only
        // where the WPF assemblies load, and the import itself must compile without them (Mono).
        static bool HostedByApp() { return theMainForm.App != null; }
        static bool LaunchedFromTas3D() { return theMainForm.RunFromTas3D; }

        public static void OutputLogFile(string FilePathTBD, string LogString)
        {
            // Assumes a three-letter extension after the dot. For example, "C:\x\b.tbd" becomes
            // "C:\x\b", which FMT_INPImportLogTxt then formats before ".txt" is added.
            string LogFilePath = FilePathTBD.Remove(FilePathTBD.Length - 4, 4); // Removes the file extension, then...
            LogFilePath = modMisc.FmtStr(Strings.FMT_INPImportLogTxt, LogFilePath) + ".txt"; // Adds the suffix text and puts the extension back on.

            // The false argument makes each run overwrite any earlier log rather than append to
            // it.
            StreamWriter objLogFile = new StreamWriter(LogFilePath, false, Encoding.Default);
            objLogFile.Write(LogString);
            objLogFile.Close();
        }

    }

    /// <summary>
    /// Helpers shared by the import: message boxes, exit paths, log building, string and path
    /// trimming, imperial-to-SI unit conversion, UI language lookup and progress-form wrappers.
    /// </summary>
    static class modMisc
    {

        public static void MsgBox(string message)
        {
            MessageBox.Show(message);
        }

        public static void MsgBox(string message, System.Windows.Forms.MessageBoxIcon icon, string title)
        {
            System.Windows.Forms.MessageBox.Show(message, title, System.Windows.Forms.MessageBoxButtons.OK, icon);
        }

        /// <summary>
        /// Releases the TBD COM object if one exists, tells the user, and ends the process with -1
        /// whatever the run mode.
        /// </summary>
        public static void UserForcedExit(clsProjectManager PM)
        {
            if (PM?.TBD != null) { EDSL.Controls.FileAccess.ClearCOMObject(PM.TBD); }
            MsgBox(Strings.STR_ImportCancelledByUser, MessageBoxIcon.Asterisk, Strings.LBL_INPConversionWizard);
            Environment.Exit(-1);
        }

        /// <summary>
        /// These overloads fill the placeholders in errorDetails through string.Format, then hand
        /// the result to the three-argument version.
        /// </summary>
        public static void ErrorAndExit(clsProjectManager PM, string errorDetails, string Info1, string errorCode)
        {
            errorDetails = FmtStr(errorDetails, Info1);
            ErrorAndExit(PM, errorDetails, errorCode);
        }

        public static void ErrorAndExit(clsProjectManager PM, string errorDetails, string Info1, string Info2, string errorCode)
        {
            errorDetails = FmtStr(errorDetails, Info1, Info2);
            ErrorAndExit(PM, errorDetails, errorCode);
        }

        /// <summary>
        /// The two modes differ. In reference mode the single-line message is written to the
        /// console and thrown, so the caller can catch it. Otherwise a multi-line box is shown and
        /// the process exits with -1. In both modes the COM object is released first.
        /// </summary>
        public static void ErrorAndExit(clsProjectManager PM, string errorDetails, string errorCode)
        {
            if (PM?.TBD != null) { EDSL.Controls.FileAccess.ClearCOMObject(PM.TBD); }
            if (modMain.RunningAsReference)
            {
                // The code is always shown with "17" in front, so "1071" appears as 171071.
                string ErrorMessage = Strings.STR_FileConversionCannotContinue + " " + errorDetails + " " + Strings.STR_ImportCancelled + " 17" + errorCode;
                Console.WriteLine(ErrorMessage);
                throw new Exception(ErrorMessage);
            }
            else
            {
                MsgBox(Strings.STR_FileConversionCannotContinue + "\r\n\r\n" + errorDetails + "\r\n\r\n" + Strings.STR_ImportCancelled + "\r\n\r\n\r\n17" + errorCode, MessageBoxIcon.Warning, Strings.LBL_INPConversionWizard);
                Environment.Exit(-1);
            }
        }

        public static void DBGMSG(string message)
        {
        }

        /// <summary>
        /// Each entry is followed by a blank line. Any entry makes LogFileString non-empty, which
        /// ImportINPtoTas treats as issues encountered.
        /// </summary>
        public static void AddCommentToLogFile(clsProjectManager PM, string message)
        {
            PM.INP.LogFileString += message + "\r\n\r\n";
        }

        public static void AddCommentToLogFile(clsProjectManager PM, string message, string Info1)
        {
            AddCommentToLogFile(PM, FmtStr(message, Info1));
        }

        public static void AddCommentToLogFile(clsProjectManager PM, string message, string Info1, string Info2)
        {
            AddCommentToLogFile(PM, FmtStr(message, Info1, Info2));
        }

        public static void AddDebugCommentToLogFile(clsProjectManager PM, string message)
        {
        }

        /// <summary>
        /// Joins the elements with no separator: ["A","B"] gives "AB", and an empty array gives "".
        /// </summary>
        public static string ArrayToString(String[] myArray)
        {
            string construct = "";
            for (int i = 0; i < myArray.Length; i++)
            {
                construct = construct + myArray[i];
            }
            return construct;
        }
        /// <summary>
        /// Packs the colour with red in the low byte, green in the middle byte and blue in the high
        /// byte: B*65536 + G*256 + R. Yellow (R 255, G 255, B 0) gives 65535.
        /// </summary>
        public static uint ColourToUInt(Color Col)
        {
            uint multiplier = 256;
            return (multiplier * multiplier * Col.B) + (multiplier * Col.G) + (Col.R);
        }

        /// <summary>
        /// Indexes above 20 wrap back into 1 to 20 by repeated subtraction, so 21 gives 1 and 40
        /// gives 20. Zero and negative indexes fall to the default 0.
        /// </summary>
        public static uint ColourCycle(int Index)
        {
            // Colours we can use MediumOrchid, MediumSlateBlue, MediumSeaGreen, MediumVioletRed, Olive MediumTurquoise
            while (Index > 20)
            {
                Index -= 20;
            }
            switch (Index)
            {
                case 1: return ColourToUInt(Color.Yellow);
                case 2: return ColourToUInt(Color.Turquoise);
                case 3: return ColourToUInt(Color.Green);
                case 4: return ColourToUInt(Color.Cyan);
                case 5: return ColourToUInt(Color.LightBlue);
                case 6: return ColourToUInt(Color.DeepPink);
                case 7: return ColourToUInt(Color.DarkRed);
                case 8: return ColourToUInt(Color.Tan);
                case 9: return ColourToUInt(Color.SandyBrown);
                case 10: return ColourToUInt(Color.Pink);
                case 11: return ColourToUInt(Color.OrangeRed);
                case 12: return ColourToUInt(Color.MediumBlue);
                case 13: return ColourToUInt(Color.Magenta);
                case 14: return ColourToUInt(Color.GreenYellow);
                case 15: return ColourToUInt(Color.RosyBrown);
                case 16: return ColourToUInt(Color.Beige);
                case 17: return ColourToUInt(Color.DarkCyan);
                case 18: return ColourToUInt(Color.Purple);
                case 19: return ColourToUInt(Color.LimeGreen);
                case 20: return ColourToUInt(Color.ForestGreen);
                default: return 0; //Black
            }
        }

        /// <summary>
        /// Matches only exact upper-case full or three-letter names, so "Jan" or "JANU" returns 0.
        /// </summary>
        public static int MonthNameToNumber(string mName)
        {
            switch (mName)
            {
                case "JANUARY": case "JAN":
                    return 1;
                case "FEBRUARY": case "FEB":
                    return 2;
                case "MARCH": case "MAR":
                    return 3;
                case "APRIL": case "APR":
                    return 4;
                case "MAY":
                    return 5;
                case "JUNE": case "JUN":
                    return 6;
                case "JULY": case "JUL":
                    return 7;
                case "AUGUST": case "AUG":
                    return 8;
                case "SEPTEMBER": case "SEP":
                    return 9;
                case "OCTOBER": case "OCT":
                    return 10;
                case "NOVEMBER": case "NOV":
                    return 11;
                case "DECEMBER": case "DEC":
                    return 12;
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Returns everything before the last separator, with no trailing separator, e.g.
        /// "C:\a\b.inp" gives "C:\a". A path with no separator gives "".
        /// </summary>
        public static string FolderPathFromPath(string myPath)
        {
            // "C:\a\b.inp" splits into ["C:","a","b.inp"]. The loop skips the last element and
            // adds a separator only between the kept ones.
            string[] split = myPath.Split(Path.DirectorySeparatorChar);
            string folder = "";

            for (int i = 0; i < split.Length - 1; i++)
            {
                folder = folder + split[i];
                if (i < (split.Length - 2))
                { // If it's not the last one.
                    folder = folder + Path.DirectorySeparatorChar;
                }
            }
            return folder;
        }

        /// <summary>
        /// A name ending "inp" loses four characters, and one ending "in" loses three, on the
        /// assumption that a dot comes before them: "a.inp" gives "a" and "b.in" gives "b". Any
        /// other ending gives "".
        /// </summary>
        public static string PathToFileNameNoExtension(string myPath)
        {
            string fileName = FileNameFromPath(myPath);

            if (fileName.ToLowerInvariant().EndsWith("inp"))
            {
                fileName = fileName.Remove(fileName.Length - 4);
            }
            else if (fileName.ToLowerInvariant().EndsWith("in"))
            {
                fileName = fileName.Remove(fileName.Length - 3);
            }
            else
            {
                fileName = "";
            }

            return fileName;
        }

        /// <summary>
        /// Only the directory separator is treated as a separator. A path without one is returned unchanged.
        /// </summary>
        public static string FileNameFromPath(string myPath)
        {
            string[] subPath = myPath.Split(Path.DirectorySeparatorChar);
            // Split always returns at least one element, so the last index is valid even for an
            // empty path.
            return subPath[subPath.Length - 1];
        }

        /// <summary>
        /// The input is converted from degrees to radians before the Math call, so DegCos(60) gives
        /// about 0.5.
        /// </summary>
        public static float DegCos(float angle)
        {
            return Convert.ToSingle(Math.Cos((angle * Math.PI) / 180));
        }
        public static float DegSin(float angle)
        {
            return Convert.ToSingle(Math.Sin((angle * Math.PI) / 180));
        }
        /// <summary>
        /// Takes a tangent ratio, not an angle, and returns degrees: an input of 1 gives 45.
        /// </summary>
        public static float DegArcTan(float angle)
        {
            return Convert.ToSingle((Math.Atan(angle) * 180) / Math.PI);
        }
        /// <summary>
        /// Takes the square root by raising to the power 0.5, so (3, 4) gives 5.
        /// </summary>
        public static float Hypot(float s1, float s2)
        {
            return Convert.ToSingle(Math.Pow(s1 * s1 + s2 * s2, 0.5));
        }

        /// <summary>
        /// Culture name cached by OurLanguage on first use, so the registry is read only once per
        /// process.
        /// </summary>
        private static string LangString;

        /// <summary>
        /// Strict comparison in both directions, so the difference must be below 0.05: 2.0 and 2.03
        /// match, but 2.0 and 2.1 do not.
        /// </summary>
        public static bool Within1DP(float a, float b)
        {
            return ((a + 0.05) > b) && ((b + 0.05) > a);
        }
        public static bool Within2DP(float a, float b)
        {
            return ((a + 0.005) > b) && ((b + 0.005) > a);
        }
        /// <summary>
        /// Same symmetric strict test as Within1DP, with the caller's tolerance.
        /// </summary>
        public static bool IsWithin(float tol, float s1, float s2)
        {
            if ((s1 + tol) > s2 && (s2 + tol) > s1) { return true; } else { return false; }
        }
        /// <summary>
        /// In all the Convert* pairs below, useSI true means the value is already metric and is
        /// returned unchanged. For example, 10 ft becomes 3.048 m. The string overloads parse with
        /// the current culture, which ImportINPtoTas sets to en-GB, so "." is the decimal
        /// separator.
        /// </summary>
        public static float ConvertLength(float myLen, bool useSI)
        {// Lengths are in feet, so convert to metres (1 foot = 0.3048 metres)
            return (useSI) ? myLen : 0.3048f * myLen;
        }
        public static float ConvertLength(string myLen, bool useSI)
        {
            return ConvertLength(Convert.ToSingle(myLen), useSI);
        }
        public static float ConvertArea(float myArea, bool useSI)
        {// Areas are in square feet, so convert to square metres (1 ft2 = 0.0929 m2)
            return (useSI) ? myArea : 0.09290304f * myArea;
        }
        public static float ConvertArea(string myArea, bool useSI)
        {
            return ConvertArea(Convert.ToSingle(myArea), useSI);
        }
        public static float ConvertUValue(float myUVal, bool useSI)
        {// U-Values are in Btu/ft2/hr/F, so convert to W/m2/K (1 Btu/ft2/hr/F = 5.6782 W/m2/K)
            return (useSI) ? myUVal : 5.678264f * myUVal;
        }
        public static float ConvertUValue(string myUVal, bool useSI)
        {
            return ConvertUValue(Convert.ToSingle(myUVal), useSI);
        }
        public static float ConvertGain(float myGain, bool useSI)
        {// Gains are in Btu/hr, so convert to W (1 Btu/hr = 0.29307 W)
            return (useSI) ? myGain : 0.29307112f * myGain;
        }
        public static float ConvertGain(string myGain, bool useSI)
        {
            return ConvertGain(Convert.ToSingle(myGain), useSI);
        }
        public static float ConvertGainPerArea(float myGPA, bool useSI)
        {// Gains per Area are in Btu/hr/ft2, so convert to W/m2 (1 Btu/hr = 0.29307 W) so (1 Btu/hr/ft2 = 3.1546 W/m2)
            return (useSI) ? myGPA : 0.29307112f * myGPA / 0.09290304f;
        }
        public static float ConvertGainPerArea(string myGPA, bool useSI)
        {
            return ConvertGainPerArea(Convert.ToSingle(myGPA), useSI);
        }
        public static float ConvertConductivity(float myConduct, bool useSI)
        {// Conductivity is in Btu/hr/ft/F, so convert to W/m/K (1 Btu/hr/ft/F = 1.7307 W/m/K)
            return (useSI) ? myConduct : 1.730735f * myConduct;  // Exact Multiplier is 1.73073465273751
        }
        public static float ConvertConductivity(string myConduct, bool useSI)
        {
            return ConvertConductivity(Convert.ToSingle(myConduct), useSI);
        }
        public static float ConvertDensity(float myDens, bool useSI)
        {// Density is in lb/ft3, so convert to kg/m3 (1 lb/ft3 = 16.0185 kg/m3)
            return (useSI) ? myDens : 16.018463f * myDens;
        }
        public static float ConvertDensity(string myDens, bool useSI)
        {
            return ConvertDensity(Convert.ToSingle(myDens), useSI);
        }
        public static float ConvertSpecHt(float mySH, bool useSI)
        {// Specific Heat is Btu/Pound/F, so convert to J/kg/K (1 Btu/pound*degF = 4186.8 J/kg*K)
            return (useSI) ? mySH : 4186.801f * mySH; // Exact Multiplier is 4186.8010936
        }
        public static float ConvertSpecHt(string mySH, bool useSI)
        {
            return ConvertSpecHt(Convert.ToSingle(mySH), useSI);
        }
        public static float ConvertResistance(float myResist, bool useSI)
        {// Resistance is in h*ft2*F/Btu, so convert to m2*K/W (1 h*ft2*F/Btu = 0.1761102 m2*K/W)
            return (useSI) ? myResist : 0.17611016f * myResist;
        }
        public static float ConvertResistance(string myResist, bool useSI)
        {
            return ConvertResistance(Convert.ToSingle(myResist), useSI);
        }
        /// <summary>
        /// Shifts by 32 before scaling, so 212 becomes 100 and 32 becomes 0.
        /// </summary>
        public static float ConvertTemp(float myTemp, bool useSI)
        {
            return (useSI) ? myTemp : (5f / 9f) * (myTemp - 32f);
        }
        public static float ConvertTemp(string myTemp, bool useSI)
        {
            return ConvertTemp(Convert.ToSingle(myTemp), useSI);
        }
        /// <summary>
        /// 0.0283168466 is the cubic-foot-to-cubic-metre factor.
        /// </summary>
        public static float ConvertVolume(float myVol, bool useSI)
        {
            return (useSI) ? myVol : 0.0283168466f * myVol;
        }
        public static float ConvertVolume(string myVol, bool useSI)
        {
            return ConvertVolume(Convert.ToSingle(myVol), useSI);
        }
        public static float ConvertVolPerArea(float myVPA, bool useSI) // this is m3/m2, or ft3/ft2 which is zero-dimensional, so the same as ft/ft for the FF calc
        {
            // The ratio 0.0283168466 / 0.09290304 works out to 0.3048, so this is the same as
            // converting a length in feet.
            return (useSI) ? myVPA : 0.0283168466f * myVPA / 0.09290304f;
        }
        public static float ConvertVolPerArea(string myVPA, bool useSI)
        {
            return ConvertVolPerArea(Convert.ToSingle(myVPA), useSI);
        }

        /// <summary>
        /// Trims only the ends and removes every tab, so internal spaces stay: " A\tB " becomes
        /// "AB". The passed array is changed in place and also returned.
        /// </summary>
        public static String[] RemoveSpaces(String[] stringarray)
        {
            for (int i = 0; i < stringarray.Length; i++)
            {
                stringarray[i] = stringarray[i].Trim();
                stringarray[i] = stringarray[i].Replace("\t", "");
            }
            return stringarray;
        }
        /// <summary>
        /// Removes every leading '(' and every trailing ')' independently: "((x))" gives "x", and
        /// the unbalanced "(a" gives "a".
        /// </summary>
        public static string RemoveBrackets(string myString)
        {
            myString = myString.TrimStart('(');
            myString = myString.TrimEnd(')');
            return myString;
        }
        public static string RemoveAsterix(string myString)
        {
            return myString.Trim(new char[] { '*' });
        }
        /// <summary>
        /// removeQuoted refers to the same array as myArray, so the caller's array is changed in
        /// place.
        /// </summary>
        public static string[] RemoveQuotesArray(string[] myArray)
        {
            string[] removeQuoted = myArray;
            for (int i = 0; i < myArray.Length; i++)
            {
                removeQuoted[i] = RemoveQuotes(removeQuoted[i]);
            }
            return removeQuoted;
        }
        public static string FmtStr(string ResourceString, string InsertString)
        {
            return string.Format(ResourceString, InsertString);
        }
        public static string FmtStr(string ResourceString, string InsertString1, string InsertString2)
        {
            return string.Format(ResourceString, InsertString1, InsertString2);
        }
        public static string FmtStr(string ResourceString, string InsertString1, string InsertString2, string InsertString3)
        {
            return string.Format(ResourceString, InsertString1, InsertString2, InsertString3);
        }
        /// <summary>
        /// Strips every leading and trailing double quote, so "\"\"x\"" gives x, while quotes
        /// inside the text stay.
        /// </summary>
        public static string RemoveQuotes(string thisString)
        {
            thisString = thisString.TrimStart('"');
            thisString = thisString.TrimEnd('"');
            return thisString;
        }
        /// <summary>
        /// Uses the current culture's number format, so under en-GB "1.5" is numeric and "1,5"
        /// gives a different result.
        /// </summary>
        public static bool IsNumeric(string s)
        {
            float tryout;
            return float.TryParse(s, out tryout);
        }

        /// <summary>
        /// Only the UI culture, which governs resource lookups such as Strings, changes here. The
        /// CurrentCulture set in ImportINPtoTas still governs number parsing.
        /// </summary>
        public static void SetLanguage()
        {// This sets the language of .Net objects, depending on the users choice (held in registry)
            Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage());
        }
        public static string OurLanguage()
        {
            if (string.IsNullOrEmpty(LangString))
            {
                int iLanguageNumber = 0;
                // CreateSubKey opens the key and creates it if it is missing. A missing value
                // reads as 0, which falls to the default en-GB.
                RegistryKey regInstallLanguage = Registry.CurrentUser.CreateSubKey(@"Software\EDSL\TasManager\Language");
                if (regInstallLanguage != null)
                {
                    iLanguageNumber = Convert.ToInt32(regInstallLanguage.GetValue("Language", 0));
                    regInstallLanguage.Close();
                }
                // Only the low byte is matched, so a stored 0x0407 masks to 0x07 and gives de-DE.
                switch (iLanguageNumber & 0x00FF)
                {
                    // Macros defined in "winnls.h"
                    case 0x0004: // LANG_CHINESE
                        LangString = "zh-CHS";
                        return LangString;
                    case 0x0007: // LANG_GERMAN
                        LangString = "de-DE";
                        return LangString;
                    case 0x0009: // LANG_ENGLISH
                        LangString = "en-GB";
                        return LangString;
                    case 0x0010: // LANG_ITALIAN
                        LangString = "it-IT";
                        return LangString;
                    default:
                        LangString = "en-GB";
                        return LangString;
                }
            }
            else
            {
                return LangString;
            }
        }

        //------------ Progress Bar Code ------------

        public static void ProgSetProgress(int myProg)
        {
            // Every Prog* wrapper checks RunningAsReference first, so in reference mode
            // theProgForm is never used and may be left unset.
            if (!modMain.RunningAsReference)
            {
                modMain.theProgForm.SetProgress(myProg);
            }
        }
        /// <summary>
        /// Passes RefreshAndCheck through to the form, which handles it there, instead of needing a
        /// separate ProgRefresh call.
        /// </summary>
        public static void ProgSetProgress(float myProg, bool RefreshAndCheck)
        {
            if (!modMain.RunningAsReference)
            {
                modMain.theProgForm.SetProgress(myProg, RefreshAndCheck);
            }
        }
        public static void ProgRefresh()
        {
            if (!modMain.RunningAsReference)
            {
                modMain.theProgForm.Refresh();
            }
        }
        public static void ProgSetStatus1(string message)
        {
            if (!modMain.RunningAsReference)
            {
                modMain.theProgForm.SetStatus1(message);
            }
        }
        public static void ProgSetStatus2(string message)
        {
            if (!modMain.RunningAsReference)
            {
                modMain.theProgForm.SetStatus2(message);
            }
        }
        public static void ProgShowProgBar(bool show)
        {
            if (!modMain.RunningAsReference)
            {
                modMain.theProgForm.ShowProgBar(show);
            }
        }

    }
}
