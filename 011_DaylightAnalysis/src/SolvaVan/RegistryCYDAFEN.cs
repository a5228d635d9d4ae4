/*
 * Reads and writes per-user values in the Windows registry under a fixed base key in
 * HKEY_CURRENT_USER, with one subkey per application name. RegistryEDSL holds the application name
 * and a CurrentUser. CurrentUser reads that name back through its parent reference for every path
 * it builds.
 */
using Microsoft.Win32;
using System.Windows.Forms;

namespace SolvaVan
{
    public class RegistryEDSL
    {
        private SolvaVan.CurrentUser currentUser;

        private string applicationName;

        public RegistryEDSL(string ApplicationName)
        {
            applicationName = ApplicationName;
            currentUser = new CurrentUser(this);
        }

        public CurrentUser CurrentUser { get { return currentUser; } }

        public string ApplicationName { get { return applicationName; } }
    }

    public class CurrentUser
    {
        private RegistryEDSL parent;
        
        private string currentUserBase = @"HKEY_CURRENT_USER\SOFTWARE\CYDAFEN\";

        public CurrentUser(RegistryEDSL Parent)
        {
            parent = Parent;
        }

        public void WriteValue(string ApplicationName, string Key, object Value)
        {
            // Registry.GetValue returns null both when the value is missing and when the key is,
            // and the subkey is then created under the current user before SetValue writes the
            // value.
            if (Registry.GetValue(currentUserBase+@"\"+parent.ApplicationName, Key, null) == null)
            {
                Registry.CurrentUser.CreateSubKey(@"SOFTWARE\CYDAFEN\"+parent.ApplicationName, RegistryKeyPermissionCheck.ReadWriteSubTree);
            }
            Microsoft.Win32.Registry.SetValue(currentUserBase + @"\" + parent.ApplicationName, Key, Value);
        }

        private object readValue(string Key)
        {
            return Microsoft.Win32.Registry.GetValue(currentUserBase + @"\" + parent.ApplicationName, Key, null);
        }
        public object ReadValue(string key)
        {
            return readValue(key);
        }
        /// <summary>
        /// Any non-string value falls back to the default: a value stored as a DWORD comes back as
        /// an int and returns defaultValue, as does a missing key or value.
        /// </summary>
        public string ReadValueStr(string key, string defaultValue)
        {
            object value = readValue(key);
            if (value is string)
            {
                return (string)value;
            }
            return defaultValue;
        }
    }
}
