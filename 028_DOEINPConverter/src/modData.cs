/*
 * Helpers for reading an INP text file and building the project's INP model held in PM.INP.
 * ReadINPFileToArray turns the file into one string per record, with comments and line breaks
 * removed. ExtractLibraryMaterialData parses one material record into PM.INP.Materials.
 * ProcessString2016 and SplitStringUnquotedCommas split record text into tokens, leaving quoted
 * text intact. SpaceIndexFromName and SpaceIndexFromGUID look up entries in PM.INP.Spaces and call
 * modMisc.ErrorAndExit when nothing matches.
 */
using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Text;
using DOE_INP_Converter.Classes;
using DOE_INP_Converter.Properties;

namespace DOE_INP_Converter
{
    static class modData
    {
        /// <summary>
        /// Linear search that returns the index of the first space whose Name equals myName
        /// exactly, with case counted. If names repeat, the earlier space wins. If none match,
        /// ErrorAndExit is called with code 1009.
        /// </summary>
        public static int SpaceIndexFromName(clsProjectManager PM, string myName)
        {
            int countOfSpaces = PM.INP.Spaces.Count;

            for (int a = 0; a < countOfSpaces; a++)
            {
                if (PM.INP.Spaces[a].Name == myName)
                {
                    return a;
                }
            }

            modMisc.ErrorAndExit(PM, Strings.FMT_FailedToLocateReferencedSpace, myName, "1009");
            return 0;
        }
        /// <summary>
        /// Same search as SpaceIndexFromName, but it compares GUID values and reports code 1114
        /// when no space matches.
        /// </summary>
        public static int SpaceIndexFromGUID(clsProjectManager PM, string myGUID)
        {
            int countOfSpaces = PM.INP.Spaces.Count;

            for (int a = 0; a < countOfSpaces; a++)
            {
                if (PM.INP.Spaces[a].GUID == myGUID)
                {
                    return a;
                }
            }

            modMisc.ErrorAndExit(PM, Strings.FMT_FailedToLocateReferencedSpace, myGUID, "1114");
            return 0;
        }
        /// <summary>
        /// Lines starting with ".." end a record and lines starting with "$" are comments. Leading
        /// whitespace is not trimmed, so an indented ".." line is not recognised.
        /// </summary>
        public static bool IsBreakOrCommentLine(string thisLine)
        {
            if (thisLine.StartsWith(".."))
            {
                return true;
            }
            if (thisLine.StartsWith("$"))
            {
                return true;
            }
            return false;
        }
        public static bool IsBreakLine(String thisLine)
        {
            if (thisLine.StartsWith(".."))
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Index points at the record's first line, and the line after it must exist for the
        /// LIBRARY-ENTRY check. Parsing then runs from Index until a line starting with ".." or the
        /// end of myArray.
        /// </summary>
        public static void ExtractLibraryMaterialData(clsProjectManager PM, String[] myArray, int Index, bool overrideUSunits)
        {
            if (myArray[Index + 1].StartsWith("LIBRARY-ENTRY"))
            {
                /// Don't create material nodes that serve merely as library entries... i.e., uninstantiated. 
                return;
            }
            var isMetric = PM.INP.UseMetric;
            // When overrideUSunits is set, every value in the record is converted as US units,
            // even in a metric project.
            if (overrideUSunits)
                isMetric = false;
            var NewMaterial = new clsINPMaterial();
            while (Index < myArray.Length && !modData.IsBreakLine(myArray[Index]))
            {
                var myKeywords = myArray[Index].Split('=');
                // Lines without an '=' are skipped, so a record's keywords may come in any order.
                if (myKeywords.Length > 1)
                {
                    myKeywords = modMisc.RemoveSpaces(myKeywords);
                    // The header line has the form "name = MATERIAL", so the material's name sits
                    // on the left of the '='.
                    if (myKeywords[1] == "MATERIAL")
                    {
                        NewMaterial.Name = modMisc.RemoveQuotes(myKeywords[0]);
                    }
                    else
                    {
                        switch (myKeywords[0])
                        {
                            case "TYPE":
                                switch (myKeywords[1])
                                {
                                    case "PROPERTIES":
                                        NewMaterial.MType = modEnums.MaterialType.Properties;
                                        break;
                                    case "RESISTANCE":
                                        NewMaterial.MType = modEnums.MaterialType.Resistance;
                                        break;
                                }
                                break;
                            case "RESISTANCE":
                                // A RESISTANCE keyword with no earlier TYPE line makes the
                                // material a resistance type. An explicit TYPE that comes before
                                // it is kept.
                                if (NewMaterial.MType == modEnums.MaterialType.Unspecified)
                                {
                                    NewMaterial.MType = modEnums.MaterialType.Resistance;
                                }
                                NewMaterial.Resistance = modMisc.ConvertResistance(myKeywords[1], isMetric);
                                break;
                            case "DESCRIPTION":
                                NewMaterial.Description = modMisc.RemoveQuotes(myKeywords[1]);
                                break;
                            case "THICKNESS":
                                NewMaterial.Thickness = modMisc.ConvertLength(myKeywords[1], isMetric);
                                break;
                            case "CONDUCTIVITY":
                                NewMaterial.Conductivity = modMisc.ConvertConductivity(myKeywords[1], isMetric);
                                break;
                            case "DENSITY":
                                NewMaterial.Density = modMisc.ConvertDensity(myKeywords[1], isMetric);
                                break;
                            case "SPECIFIC-HEAT":
                                NewMaterial.SpecificHeat = modMisc.ConvertSpecHt(myKeywords[1], isMetric);
                                break;
                            // Any keyword not listed here aborts the conversion with code 1010.
                            default:
                                modMisc.ErrorAndExit(PM, Strings.STR_UnexpectedError, "1010");
                                break;
                         }
                    }
                }
                //  This generic routine is intended to permit users to enter properties in any order...  
                Index++;
            }
            // The material is added even if no header line set its name.
            PM.INP.Materials.Add(NewMaterial);
        }
        public static string[] ReadINPFileToArray(string FilePath)
        {
            string currline = "";
            int pctShown = 0;
            int pctDone = 0;

            int lineCount = 0;
            // First pass only counts lines, so the second pass can report progress against the
            // total.
            using (var p = new StreamReader(FilePath, System.Text.Encoding.Default))
            {
                while (!p.EndOfStream)
                {
                    currline = p.ReadLine();
                    lineCount++;
                }
            }
            int countAllLines = lineCount;
            lineCount = 0;

            modMisc.ProgSetProgress(0);
            modMisc.ProgShowProgBar(true);

            currline = "";
            var SetOfStrings = new Collection<string>();
            string fileInString = "";

            using (StreamReader reader = new StreamReader(FilePath, Encoding.Default))
            {
                while (!reader.EndOfStream)
                {
                    currline = reader.ReadLine().Trim();
                    // Blank lines, lines starting with "$" and lines starting with "##" are
                    // dropped. On other lines, everything from the first "$" onward is cut off as
                    // a trailing comment.
                    if (!string.IsNullOrEmpty(currline) && (!currline.StartsWith("$") && !(currline.StartsWith("##"))))
                    {
                        if (currline.Contains("$"))
                        {
                            currline = currline.Split('$')[0];
                        }
                        // Each kept line is prefixed with "\r\n". Later this becomes a space, so
                        // the words of a multi-line record stay separated.
                        fileInString = fileInString + "\r\n" + currline;
                    }
                    lineCount++;

                    // Every 500 lines the text built so far is moved into SetOfStrings. This keeps
                    // each repeated concatenation working on a short string.
                    if (lineCount % 500 == 0)
                    {
                        SetOfStrings.Add(fileInString);
                        fileInString = "";

                        // Progress grows with the square of the fraction read and only reaches 50
                        // here. For example, 1000 of 2000 lines gives 50 × 0.25 = 12.5, which
                        // Convert.ToInt32 rounds to 12.
                        pctDone = Convert.ToInt32(50F * ((Convert.ToSingle(lineCount) * Convert.ToSingle(lineCount)) / (Convert.ToSingle(countAllLines) * Convert.ToSingle(countAllLines))));
                        if (pctDone > pctShown)
                        {
                            modMisc.ProgSetProgress(pctDone, true);
                            pctShown = pctDone;
                        }
                    }
                }

                SetOfStrings.Add(fileInString);
                fileInString = "";
            }

            foreach (string myString in SetOfStrings)
            {
                fileInString = fileInString + myString;
            }

            // Once ".." becomes "$", every record ends in the same separator. Comment text was
            // already cut at "$", so a "$" left over from the file can also split a record.
            fileInString = fileInString.Replace("..", "$");    //  Terminates a record, converted to universal terminator here.
            fileInString = fileInString.Replace("\r\n", " ");   //  Linfeeds are eliminated in this step!
            fileInString = fileInString.Replace("\t", " ");
            // Empty pieces are dropped, so consecutive terminators never give blank records.
            return fileInString.Split(new[] { '$' }, StringSplitOptions.RemoveEmptyEntries);
        }
        /// <summary>
        /// Adds a construction and a building element that refers to it, both named
        /// Strings.LBL_Null. This gives references that name no real construction something to
        /// resolve to.
        /// </summary>
        public static void CreateINPNullConstructionBE(clsProjectManager PM)
        {
            var CSTRUC = new clsINPConstruction();
            CSTRUC.Name = Strings.LBL_Null;
            PM.INP.Constructions.Add(CSTRUC);
            var NewBuildingElement = new clsINPBuildingElement();
            NewBuildingElement.ConstructionName = Strings.LBL_Null;
            PM.INP.BuildingElements.Add(NewBuildingElement);
        }
        /// <summary>
        /// Example: NAME = *a b* (1 2) first becomes NAME = "a b" (1 2). Spaces outside quotes and
        /// parentheses then turn into $, and the parenthesis marker becomes "$(", giving NAME$=$"a
        /// b"$$(1 2). Splitting on '$' can therefore produce empty entries.
        /// </summary>
        public static void ProcessString2016(ref string myString)
        {
            myString = myString.Replace('*', '"');
            //  Spaces outside quotes and parentheses become $ separators; each opening parenthesis is preceded by a $.
            var InQuotes = false;       //  Prime
            var InParen = false;
            var myArray = myString.ToCharArray();
            for (int count = 0; count < myString.Length; count++)
            {
                if (myArray[count] == '"')
                {
                    InQuotes = !InQuotes;
                }
                else if (myArray[count] == '(' && !InQuotes)
                {
                    InParen = true;
                    // '£' is a temporary marker, because adding "$(" here would change the array
                    // length during the loop.
                    myArray[count] = '£';
                }
                else if (myArray[count] == ')' && !InQuotes)
                {
                    InParen = false;
                }
                else if (myArray[count] == ' ' && !InQuotes && !InParen)
                {
                    myArray[count] = '$';
                }
            }
            myString = new string(myArray);
            myString = myString.Replace("£", "$(");
        }
        /// <summary>
        /// Example: *a,b*,c becomes "a,b",c, then "a,b"$c, and splits into "a,b" (with its quotes)
        /// and c.
        /// </summary>
        public static string[] SplitStringUnquotedCommas(string myString)
        {
            myString = myString.Replace('*', '"');
            //  This portion of code: Converts commas outside quotes to dollars
            var InQuotes = false;       //  Prime
            var myArray = myString.ToCharArray();
            for (int count = 0; count < myString.Length; count++)
            {
                if (myArray[count] == '"')
                {
                    InQuotes = !InQuotes;
                }
                else if (myArray[count] == ',' && !InQuotes)
                {
                    myArray[count] = '$';
                }
            }
            myString = new string(myArray);
            // Empty fields are kept, so a,,b gives three entries with an empty middle one. Any '$'
            // already in the input also acts as a split point.
            return myString.Split('$');
        }
    }
}
