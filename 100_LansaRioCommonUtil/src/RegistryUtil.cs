using System;
using Microsoft.Win32;

namespace LansaRio.Common.Util
{
    /// <summary>
    /// All members share static state, so SubKey and BaseRegistryKey set by one caller affect every
    /// other caller in the process.
    /// </summary>
    public class RegistryUtil
    {
        #region static fields
        static string _subKey;
        static RegistryKey _baseRegistryKey;

        static RegistryUtil()
        {
            //Default values
            _subKey = null;
            _baseRegistryKey = Registry.LocalMachine;
        }
        #endregion static fields

        #region static methods

        public static RegistryKey FindRegisteredApplication(string appName)
        {
            // Machine-wide registration takes priority; the per-user hive is tried only when none
            // is found there.
            RegistryKey rk_appKey = RegistryUtil.FindApplicationKeyFromLocalMachineFolder(appName);
            if (rk_appKey == null)
                rk_appKey = RegistryUtil.FindApplicationKeyFromCurrentUserFolder(appName);
            return rk_appKey;
        }

        /// <summary>
        /// Returns null when either SOFTWARE or the application key is absent. The returned key is
        /// open and belongs to the caller.
        /// </summary>
        public static RegistryKey FindApplicationKeyFromLocalMachineFolder(string appName)
        {
            RegistryKey rk_base = Registry.LocalMachine;
            RegistryKey rk_appKey = null;

            RegistryKey rk_folder = rk_base.OpenSubKey("SOFTWARE");
            if (rk_folder != null)
                rk_appKey = rk_folder.OpenSubKey(appName);

            return rk_appKey;
        }

        public static RegistryKey FindApplicationKeyFromCurrentUserFolder(string appName)
        {
            RegistryKey rk_base = Registry.CurrentUser;
            RegistryKey rk_appKey = null;

            RegistryKey rk_folder = rk_base.OpenSubKey("Software");
            if (rk_folder != null)
                rk_appKey = rk_folder.OpenSubKey(appName);

            return rk_appKey;
        }

        /// <summary>Application subKey relative to BaseKey</summary>
        public static string SubKey
        {
            get { return _subKey; }
            set { _subKey = value; }
        }

        //<summary>Base key in registry e.g.Registry.LocalMachine</summary>
        public static RegistryKey BaseRegistryKey
        {
            get { return _baseRegistryKey; }
            set { _baseRegistryKey = value; }
        }

        //<summary>Read a registry key</summary>
        public static string Read(string keyName)
        {
            // Opening the registry key
            RegistryKey rk = _baseRegistryKey;
            // With no SubKey configured, reading returns null rather than opening the base key
            // itself.
            if (_subKey == null)
                return null;
            // Open a subKey as read-only
            RegistryKey sk1 = rk.OpenSubKey(_subKey);
            // if the subKey doesn't exist -> return
            if (sk1 == null)
            {
                return null;
            }
            else
            {
                // Value names are upper-cased, so they match only entries written through Write. A
                // non-string value fails the cast and comes back as null.
                try
                {
                    // If the RegistrySubKey doesn't exist -> return
                    return (string)sk1.GetValue(keyName.ToUpper());
                }
                catch (Exception)
                {
                    // Values do not exist
                    return null;
                }
            }
        }

        //<summary>Write a new value in the subKey</summary>
        public static bool Write(string keyName, object Value)
        {
            try
            {
                //Setting
                RegistryKey rk = _baseRegistryKey;
                // I have to use CreateSubKey (create or open it if already exits), 
                // 'cause OpenSubKey open a subKey as read-only
                if (_subKey == null)
                    return false;
                // CreateSubKey opens the key writable and creates it if needed, since OpenSubKey
                // returns a read-only key.
                RegistryKey sk1 = rk.CreateSubKey(_subKey);
                // Save the value
                sk1.SetValue(keyName.ToUpper(), Value);

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }


        //<summary>Delete a KeyValue</summary>
        public static bool DeleteKey(string keyName)
        {
            try
            {
                // Setting
                RegistryKey rk = _baseRegistryKey;
                // The name is passed as given, not upper-cased as in Write, so a value written as
                // "abc" is stored as "ABC" and is not found under "abc". A missing value throws
                // and returns false.
                RegistryKey sk1 = rk.CreateSubKey(_subKey);
                // If the RegistrySubKey doesn't exist -> return
                if (sk1 == null)
                    return true;
                else
                    sk1.DeleteValue(keyName);
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }


        //<summary>Delete a SubKey and any child</summary>
        public static bool DeleteSubKeyTree()
        {
            try
            {
                //Setting
                RegistryKey rk = _baseRegistryKey;
                // The key is opened only to test that it exists; the tree is deleted through the
                // base key.
                RegistryKey sk1 = rk.OpenSubKey(_subKey);
                // If the RegistryKey exists...
                if (sk1 != null)
                    rk.DeleteSubKeyTree(_subKey);

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        //<summary>Retrieve the count of subkeys at the current key</summary>
        public static int SubKeyCount()
        {
            // Missing keys and access errors both report zero, so zero does not prove that the key
            // exists.
            try
            {
                // Setting
                RegistryKey rk = _baseRegistryKey;
                RegistryKey sk1 = rk.OpenSubKey(_subKey);
                // If the RegistryKey exists...
                if (sk1 != null)
                    return sk1.SubKeyCount;
                else
                    return 0;
            }
            catch (Exception)
            {
                return 0;
            }
        }

        //<summary>Retrieve the count of values in the key</summary>
        public static int ValueCount()
        {
            try
            {
                // Setting
                RegistryKey rk = _baseRegistryKey;
                RegistryKey sk1 = rk.OpenSubKey(_subKey);
                // If the RegistryKey exists...
                if (sk1 != null)
                {
                    return sk1.ValueCount;
                }
                else
                    return 0;
            }
            catch (Exception)
            {
                return 0;
            }
        }
        #endregion static methods
    }
}
