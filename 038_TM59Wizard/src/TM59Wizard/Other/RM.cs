using System.Text;

using System.Resources;
using Microsoft.Win32;

namespace TM59Wizard.Other
{
    /// <summary>
    /// Wraps the resource file and the user's language setting.
    /// </summary>
    public static class RM
    {
        /// <summary>
        /// A simple method that abstracts the resource manager as a simple string returning function
        /// </summary>

        static string LangString = null;

        /// <summary>
        /// ResourceManager.GetString returns null when no resource has that name.
        /// </summary>
        public static string GetString(string ResourceName)
        {
            return TM59Wizard.Properties.Resources.ResourceManager.GetString(ResourceName);
        }

        /// <summary>
        /// A simple method that abstracts the resource manager as a function with one inserted string
        /// </summary>

        public static string FmtStr(string ResourceString, string InsertString1)
        {
            // A missing resource gives a null format string, which makes string.Format throw
            // ArgumentNullException.
            return string.Format(GetString(ResourceString), InsertString1);
        }

        /// <summary>
        /// A simple method that abstracts the resource manager as a function with a pair of inserted strings
        /// </summary>

        public static string FmtStr(string ResourceString, string InsertString1, string InsertString2)
        {
            return string.Format(GetString(ResourceString), InsertString1, InsertString2);
        }

        /// <summary>
        /// A simple method that abstracts the resource manager as a function with an array of inserted strings
        /// </summary>
        public static string FmtStr( string resourceString, string[] insertArray )
        {
            return string.Format( GetString(resourceString), insertArray );
        }

        /// <summary>
        /// A simple method that abstracts the resource manager as a image returning function
        /// </summary>

        public static System.Drawing.Image GetImage(string ImageName)
        {
            return TM59Wizard.Properties.Resources.ResourceManager.GetObject(ImageName) as System.Drawing.Image;
        }



        /// <summary>
        /// A simple method that returns the formatted string representing our selected language for resource management
        /// </summary>

        public static string OurLanguage()
        {
            // The language is read from the registry once per process and cached; later changes to
            // the setting take effect only after a restart.
            if (LangString == null)
            {
                int Language = 0;

                // CreateSubKey creates the key if it is absent, so the lookup never fails just
                // because the key is missing.
                RegistryKey Lingo = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\CYDAFEN\TasManager\Language");

                if (Lingo != null)
                {
                    // The cast assumes a DWORD value; a value stored as any other type makes the
                    // cast throw InvalidCastException.
                    Language = (int)Lingo.GetValue("Language", 0);
                    Lingo.Close();
                }

                // Only the low byte of the stored value is used. For example, 0x0809 and 0x0409
                // both map to en-GB. Unknown values also fall back to en-GB.
                switch (Language & 0xFF)
                {
                    case 0x04:
                        LangString = "zh-CHS";
                        break;
                    case 0x09:
                        LangString = "en-GB";
                        break;
                    case 0x07:
                        LangString = "de-DE";
                        break;
                    case 0x19:
                        LangString = "ru-RU";
                        break;
                    case 0x10:
                        LangString = "it-IT";
                        break;
                    default:
                        LangString = "en-GB";
                        break;
                };
            }

            return LangString;
        }
    }

}
