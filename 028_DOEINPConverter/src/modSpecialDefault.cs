using System;
using static DOE_INP_Converter.modMisc;
using DOE_INP_Converter.Classes;

namespace DOE_INP_Converter
{
    /// <summary>
    /// Holds the special-default rules that fill in constructions on exterior walls.
    /// </summary>
    static class modSpecialDefault
    {
        // Purpose: this module deals with applying Special Defaults from AnyQuest scripts to INP6
        // in a way that INP7/IDF can read.
        //
        // Some special defaults need to be read from the INP file and applied to default surface constructions.
        // The fields of a special default have to be read and
        // interpolated into a list of properties and values.

        public static string GetKeyPropertyValueExtWall(clsProjectManager PM, clsINPSpecialDefault SD, clsINPSurface mySurf)
        {
            // returns the value of the property named in SD.KeyProperties for the surface

            switch (SD.KeyProperties)
            {
                // Numbers go through Convert.ToString, so the result follows the current culture.
                // Matching against the stored values is done as plain strings.
                case "AZIMUTH":
                    {
                        return Convert.ToString(mySurf.Azimuth);
                    }

                case "CONSTRUCTION":
                    {
                        return mySurf.ConstructionName;
                    }

                case "TILT":
                    {
                        return Convert.ToString(mySurf.Tilt);
                    }

                default:
                    {
                        ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1084");
                        return "";
                    }
            }

        }

        /// <summary>
        /// Column 0 of the row is the key value, column 1 is the target value, and column 2 is the
        /// dependent property. A construction that is already set is never overwritten. A "default"
        /// key, compared without case, always applies. Any other key applies only on an exact
        /// string match.
        /// </summary>
        public static void SetTargetValueExtWall(clsProjectManager PM, clsINPSpecialDefault SD, clsINPSurface mySurf, int Index)
        {
            // sets the value of the dependent property to the value in SD.PairedValues
            string myDepVal = SD.GetValue(Index, 2);
            switch (myDepVal)
            {
                case "CONSTRUCTION":
                    {
                        if (string.IsNullOrEmpty(mySurf.ConstructionName))
                        {
                            if (SD.GetValue(Index, 0).ToLowerInvariant() == "default")
                            {
                                mySurf.ConstructionName = SD.GetValue(Index, 1);
                            }
                            else if ((IsNumeric(SD.GetValue(Index, 0)) == IsNumeric(GetKeyPropertyValueExtWall(PM, SD, mySurf)))) // both numeric or both not
                            {
                                if ((IsNumeric(SD.GetValue(Index, 0)) == IsNumeric(GetKeyPropertyValueExtWall(PM, SD, mySurf)) && SD.GetValue(Index, 0) == GetKeyPropertyValueExtWall(PM, SD, mySurf))) // values match
                                {
                                    mySurf.ConstructionName = SD.GetValue(Index, 1);
                                }

                            }

                        }

                        break;
                    }

                default:
                    {
                        ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1085");
                        break;
                    }
            }
        }

        public static void ExtractSpecialDefaultData(clsProjectManager PM, string[] myArray, int Index)
        {
            // extract from a string array of data read from the file
            clsINPSpecialDefault MyDefault = new clsINPSpecialDefault();
            MyDefault.TargetClass = "SURFACE";
            MyDefault.TargetType = "EXTERIOR-WALL";
            string tempStr = "";
            bool myBool = false;
            // Joins array entries into one string starting at Index. It stops when the next entry
            // ends with "}", and that entry is not added.
            while (!myBool)
            {
                tempStr = tempStr + myArray[Index];
                Index += 1;
                if (myArray[Index].EndsWith("}"))
                {
                    myBool = true;
                }
            }

            if (tempStr.Split('{').Length != 0) // cleanup
            {
                // Keeps only the text after the first "{".
                tempStr = tempStr.Split('{')[1];
            }

            var lineParts = tempStr.Split('(');
            lineParts = RemoveSpaces(lineParts);
            tempStr = ArrayToString(lineParts);
            lineParts = tempStr.Split(')');
            lineParts = RemoveSpaces(lineParts);

            // The part before the first ")" names the key property. Each later non-empty part
            // becomes one value row.
            MyDefault.KeyProperties = KeyPropertyFromString(lineParts[0]);

            Index = 1;
            while (Index < lineParts.Length)
            {
                if (!string.IsNullOrEmpty(lineParts[Index]))
                {
                    MyDefault.PairedValues.Add(SpecialDefaultValueFromString(PM, lineParts[Index]));
                }

                Index += 1;
            }

            PM.INP.Defaults.SpecialDefaults.Add(MyDefault);

        }

        public static string KeyPropertyFromString(string myStr)
        {
            return RemoveQuotes(myStr.Replace("{", "").Replace("switch", "").Replace("#L", "").Trim());
        }

        public static string SpecialDefaultValueFromString(clsProjectManager PM, string myStr) // returns CSV of val, targval & depprop, a single row of values from the string
        {
            // erroring will probably never happen here on well-formed anyquest files
            var lineParts = myStr.Replace("#SI", "").Replace("case", "").Replace(":", ",").Split(',');
            lineParts = RemoveSpaces(lineParts);
            lineParts = RemoveQuotesArray(lineParts);
            if (lineParts.Length != 4)
            {
                ErrorAndExit(PM, Properties.Strings.STR_UnexpectedError, "1086");
            }

            return lineParts[0] + "," + lineParts[1] + "," + lineParts[3] + ""; // "width,construction,construction"
        }

    }

}
