using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using DOE_INP_Converter.Classes;
using DOE_INP_Converter.Properties;

namespace DOE_INP_Converter
{
    static class modLibraries
    {
        #region Material Library
        public static void RetrieveMaterialFromLibrary(clsProjectManager PM, string myMatName)
        {
            string tmpStr, myLibCode;
            string thisCode;
            bool materialLocated, codeMatch;
            int i;
            string[] thisLine, libArr;

            tmpStr = Path.Combine(PM.INP.LibFolderPath, "material library.txt");
            // ErrorAndExit is expected to end the run, since the file is read right after this
            // check.
            if (!File.Exists(tmpStr))
            {
                modMisc.ErrorAndExit(
                                     PM,
                                     Strings.FMT_CouldNotLocateLibraryFile,
                                     tmpStr,
                                     "1026");
            }
            //convert the material library file into an array of strings and remove spaces
            libArr = ReadLibraryToArray(tmpStr);
            libArr = modMisc.RemoveSpaces(libArr);

            materialLocated = false;
            codeMatch = false;
            myLibCode = "";

            // Any four-character name is treated as a code, so a real four-letter material name is
            // matched by code as well as by exact name.
            if (myMatName.Length == 4)  //the material name is a code, so no need to convert it
            {
                codeMatch = true;
                myLibCode = myMatName;
            }
            else if ((myMatName.EndsWith(")")) && (myMatName.Length > 5))   //the material name ends in the correct format
            {
                codeMatch = true;
                myLibCode = TurnLibMatNameToCode(myMatName);
            }
            i = 0;
            // Only the first matching entry is imported, and the loop stops as soon as one is
            // found.
            while (!(materialLocated || i >= libArr.Length))
            {
                //look for a break line, as materials are only defined after break lines
                //verify that the next line isn't also break or comment line
                if (modData.IsBreakOrCommentLine(libArr[i]) && i + 1 < libArr.Length && !modData.IsBreakOrCommentLine(libArr[i + 1]))
                {
                    //next line contains [type of object] = [name of object].
                    thisLine = libArr[i + 1].Split('=');
                    // Lines without "=" cannot be a "name = type" header and are ignored.
                    if (thisLine.Length > 1)
                    {
                        //remove spaces from the data extracted from library file
                        thisLine = modMisc.RemoveSpaces(thisLine);
                        thisLine[0] = modMisc.RemoveQuotes(thisLine[0]);
                        //if this line applies to a material
                        if (thisLine[1] == "MATERIAL")
                        {
                            //if the material name in the library matches the INP's material name
                            if (thisLine[0] == myMatName)
                            {
                                //import the material data from Material Library
                                modData.ExtractLibraryMaterialData(PM, libArr, i + 1, true);
                                //exit the loop
                                materialLocated = true;
                            }
                            else if (codeMatch)
                            {
                                //not exact match, so we'll convert the library name to a code and try again
                                thisCode = TurnLibMatNameToCode(thisLine[0]);
                                // When the requested name is not a code, myLibCode stays "", and
                                // library names not ending in ")" also give "", so the code
                                // comparison is only reached when codeMatch is true.
                                if (thisCode == myLibCode)
                                {
                                    //import the material data from Material Library
                                    modData.ExtractLibraryMaterialData(PM, libArr, i + 1, true);
                                    //exit the loop
                                    materialLocated = true;
                                }
                            }
                        }
                    }
                }
                i += 1;
            }
            // A missing material does not stop the run; a placeholder is added so later
            // constructions still resolve, and the log records it.
            if (!materialLocated)
            {
                modConstructions.AddPlaceholderMaterial(PM, myMatName);
                modMisc.AddCommentToLogFile(
                                            PM,
                                            Strings.FMT_MaterialDoesNotExistPlaceholder,
                                            myMatName);
            }
        }

        // convert library material name to material code
        public static string TurnLibMatNameToCode(string originalString)
        {
            string tmp;
            //remove quotation marks if they are in the string
            tmp = modMisc.RemoveQuotes(originalString);

            //library name is in the correct format
            if (!tmp.EndsWith(")"))
                return "";

            // Names shorter than six characters with a trailing ")" make Substring throw, because
            // length - 6 or length - 5 falls below zero.
            int length = tmp.Length;

            // The code is taken from the last characters before the closing parenthesis, e.g.
            // "Brick (BK05)" gives "BK05".
            string result;
            // A "-" four characters from the end marks a name like "X (AB-12)": the two characters
            // before the dash plus the two after it make "AB12".
            if (tmp.Substring(length - 4, 1) == "-")
            {
                result = tmp.Substring(length - 6, 1) + tmp.Substring(length - 5, 1);
            }
            else
            {
                result = tmp.Substring(length - 5, 1) + tmp.Substring(length - 4, 1);
            }
            result += tmp.Substring(length - 3, 1) + tmp.Substring(length - 2, 1);

            return result;
        }

        // Convert Library File to Single Line String Array
        public static string[] ReadLibraryToArray(string FilePath)
        {
            string tmpStr = null;
            List<string> newList = new List<string>();

            //open the file for reading, note that we assume that there are no empty lines in the file
            StreamReader sr = new StreamReader(FilePath, Encoding.Default);

            using (sr)
            {
                // Reading stops after the line "STOP .." is stored, so anything after that marker
                // is never parsed; the marker itself stays in the array.
                while (tmpStr != "STOP .." && !sr.EndOfStream)
                {
                    tmpStr = sr.ReadLine();
                    // Empty lines are dropped, so array positions never line up with file line
                    // numbers.
                    if (!String.IsNullOrEmpty(tmpStr))
                    {
                        newList.Add(tmpStr);
                    }
                }
            }
            //next 3 lines puts the data in a single dimension string array for ease parsing
            var myArr = new string[newList.Count];
            for (var i = 0; i < newList.Count; i++)
                myArr[i] = newList[i];

            return myArr;
        }

        /// <summary>
        /// thisLine must hold at least twelve fields in the order listed below; a short line throws
        /// IndexOutOfRange and a non-numeric field throws FormatException from Convert.ToSingle.
        /// </summary>
        public static void PaneDataLibToINP(clsProjectManager PM, string[] thisLine)
        {
            //Pane ID, Pane Name, Pane Description, Pane Conductivity(W/ (m*K)), Pane Transmittance(T - solar), Pane Reflectance(R - solar Out), Pane Back Reflectance(R - solar In), Pane Transmittance(T - visible), Pane Reflectance(R - visible Out), Pane Back Reflectance(R - visible In), Pane Hemispherical Emissivity(E - IR Out), Pane Back Hemispherical Emissivity(E - IR In)

            // Add to INP Object
            var myPane = new clsINPPane
            {
                ID = thisLine[0], //Pane ID
                Name = thisLine[1], //Pane Name
                Description = thisLine[2], //Pane Description
                Conductivity = Convert.ToSingle(thisLine[3]), //Pane Conductivity (W / (m*K));
                TransSol = Convert.ToSingle(thisLine[4]),
                ReflSol = Convert.ToSingle(thisLine[5]),
                BackReflSol = Convert.ToSingle(thisLine[6]),
                TransVis = Convert.ToSingle(thisLine[7]),
                ReflVis = Convert.ToSingle(thisLine[8]),
                BackReflVis = Convert.ToSingle(thisLine[9]),
                Emiss = Convert.ToSingle(thisLine[10]),
                BackEmiss = Convert.ToSingle(thisLine[11])
            };

            PM.INP.Panes.Add(myPane);
        }

        /// <summary>
        /// Reads "KEY = value" lines starting at Index up to the next break or comment line or the
        /// end of the array, filling the glass type at myGTIndex.
        /// </summary>
        public static void GTDataLibToINP(clsProjectManager PM, string[] myArray, int Index, int myGTIndex)
        {
            var thisData = PM.INP.GlassTypes[myGTIndex];
            while (Index < myArray.Length && !modData.IsBreakOrCommentLine(myArray[Index]))
            {
                var tmpStr2 = myArray[Index].Split('=');
                // Split always returns at least one element, so this test never skips a line, and
                // a line without "=" leaves tmpStr2[1] out of range for the keyed cases.
                if (tmpStr2.Length != 0)
                {
                    tmpStr2 = modMisc.RemoveSpaces(tmpStr2);
                    switch (tmpStr2[0])
                    {
                        // CODE is accepted but not stored here.
                        case "CODE":
                            break;
                        // Pane slots 0 to 3 and gap slots 0 to 2 hold up to four panes with a gap
                        // between each pair; the arrays must already be sized for these indices.
                        case "PANE 1 ID":
                            thisData.PaneCodes[0] = tmpStr2[1];
                            break;
                        case "PANE 2 ID":
                            thisData.PaneCodes[1] = tmpStr2[1];
                            break;
                        case "PANE 3 ID":
                            thisData.PaneCodes[2] = tmpStr2[1];
                            break;
                        case "PANE 4 ID":
                            thisData.PaneCodes[3] = tmpStr2[1];
                            break;
                        case "PANE 1 WIDTH":
                            thisData.PaneWidths[0] = Convert.ToSingle(tmpStr2[1]);
                            break;
                        case "PANE 2 WIDTH":
                            thisData.PaneWidths[1] = Convert.ToSingle(tmpStr2[1]);
                            break;
                        case "PANE 3 WIDTH":
                            thisData.PaneWidths[2] = Convert.ToSingle(tmpStr2[1]);
                            break;
                        case "PANE 4 WIDTH":
                            thisData.PaneWidths[3] = Convert.ToSingle(tmpStr2[1]);
                            break;
                        case "GAP 1 GAS":
                            thisData.GapGases[0] = tmpStr2[1];
                            break;
                        case "GAP 2 GAS":
                            thisData.GapGases[1] = tmpStr2[1];
                            break;
                        case "GAP 3 GAS":
                            thisData.GapGases[2] = tmpStr2[1];
                            break;
                        case "GAP 1 WIDTH":
                            thisData.GapWidths[0] = Convert.ToSingle(tmpStr2[1]);
                            break;
                        case "GAP 2 WIDTH":
                            thisData.GapWidths[1] = Convert.ToSingle(tmpStr2[1]);
                            break;
                        case "GAP 3 WIDTH":
                            thisData.GapWidths[2] = Convert.ToSingle(tmpStr2[1]);
                            break;
                        case "NAME":
                            thisData.GTLibName = tmpStr2[1];
                            break;
                        // Any key not listed ends the run, so a new key in the library file must
                        // be added here before use.
                        default:
                            modMisc.ErrorAndExit(
                                                 PM,
                                                 Strings.STR_UnexpectedError,
                                                 "1027");
                            break;
                    }
                }
                Index = Index + 1;
            }
        }
        #endregion
    }
}
