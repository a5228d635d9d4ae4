/*
 * Holds two static helpers: one copies a file into the working folder under its own name, and the
 * other turns a one-based array into a float array.
 */
using System;
using System.IO;

namespace TasGenComm
{
    public static class TasExtensions
    {
        /// <summary>
        /// The existence check runs before File.Copy, so an existing target throws unless
        /// overwrite is set.
        /// </summary>
        public static string CopyToCurrentDirectory(string FilePath, bool overwrite)
        {
            string outFile = Path.Combine(Directory.GetCurrentDirectory(), Path.GetFileName(FilePath));

            if (!overwrite && File.Exists(outFile))
            {
                throw new Exception("File already exists in the current directory.");
            }

            File.Copy(FilePath, outFile, overwrite);

            return outFile;
        }

        public static float[] YearlySystemArrayToFloatArray(object Array)
        {
            Array varray = System.Array.CreateInstance(typeof(float), new int[] { 8761 }, new int[] { 1 });
            varray = (Array)Array;

            // The result is sized upper bound + 1 so each one-based index keeps its number. For
            // bounds 1..8760 the result has 8761 items, and slot 0 stays 0.
            float[] valsIn = new float[(varray.GetUpperBound(0)) + 1];

            for (int i = 1; i <= varray.GetUpperBound(0); i++)
            {
                valsIn[i] = (float)varray.GetValue(i);
            }

            return valsIn;
        }


    }
    

}
