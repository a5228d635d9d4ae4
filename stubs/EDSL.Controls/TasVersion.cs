// Stand-in for the maker's controls library (EDSL.Controls): TasVersion, the version text the tools write into their outputs.
using System;
using System.Reflection;

namespace EDSL.Controls
{
    public static class TasVersion
    {
        /// <summary>The version of this library, as "major.minor.build".</summary>
        public static string TasVersionString
        {
            get { return typeof(TasVersion).Assembly.GetName().Version.ToString(3); }
        }

        /// <summary>The year the copyright notice names: the current year.</summary>
        public static int CopyrightYear
        {
            get { return DateTime.Now.Year; }
        }
    }
}
