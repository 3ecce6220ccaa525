using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.Win32;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    /// <summary>
    ///     Registers and removes file type associations in the registry
    /// </summary>
    public class AssociateFilePerUser
    {
        #region External Interface

        [DllImport("Kernel32.dll")]
        private static extern uint GetShortPathName(string lpszLongPath, [Out] StringBuilder lpszShortPath, uint cchBuffer);

        /// <summary>
        ///     SetAssociation, it will create registry for any user to associate a file extension with an application
        /// </summary>
        /// <param name="storeLocation">The registry key under which the association is stored, e.g. the current user's Classes key or HKEY_CLASSES_ROOT</param>
        /// <param name="extension">the extension (ex: ".jpeg") include the "."</param>
        /// <param name="progID">the ProgID, for example "JPEG.File"</param>
        /// <param name="description">description, if null, nothing will be written</param>
        /// <param name="icon">icon filename, the file must exist</param>
        /// <param name="application">application name with full path</param>
        public static string SetAssociation(RegistryKey storeLocation, string extension, string progID, string description,
            string icon, string application)
        {
            if (string.IsNullOrEmpty(extension))
            {
                return "No Extension given";
            }

            if (string.IsNullOrEmpty(progID))
            {
                return "No progID given";
            }

            if (storeLocation == null)
            {
                return "Storage location not found";
            }

            if (!File.Exists(icon))
            {
                return "Icon file not found";
            }

            if (!File.Exists(application))
            {
                return "Associated application not found";
            }

            // The check looks for the ProgID key only. An existing extension key does not stop the
            // write and is overwritten below.
            if (KeyExists(storeLocation, progID))
            {
                return "File Association exists";
            }

            try
            {
                // The extension key's default value points to the ProgID. This is the link the
                // shell follows to find the handler.
                RegistryKey regKey = storeLocation.CreateSubKey(extension);
                regKey.SetValue("", progID);

                using (RegistryKey key = storeLocation.CreateSubKey(progID))
                {
                    if (description != null)
                    {
                        key.SetValue("", description);
                    }

                    // The icon was already checked with File.Exists, which is false for null, so
                    // this test cannot fail here.
                    if (icon != null)
                    {
                        key.CreateSubKey("DefaultIcon").SetValue("", toShortPathName(icon));
                    }

                    // The short path avoids spaces in the executable path, and "%1" is quoted so
                    // the opened file's path can contain spaces.
                    key.CreateSubKey(@"Shell\Open\Command").SetValue("", toShortPathName(application) + " \"%1\"");
                    return "File Association Created";
                }
            }
            catch (Exception e)
            {
                // Failures are reported as the returned message rather than thrown, so the caller
                // has to inspect the string.
                return e.Message;
            }
        }

        /// <summary>
        ///     Will return true if a key exists
        /// </summary>
        /// <param name="storeLocation">The registry key to look in</param>
        /// <param name="key">The name of the sub key</param>
        public static bool KeyExists(RegistryKey storeLocation, string key)
        {
            if (!string.IsNullOrEmpty(key))
            {
                if (storeLocation != null)
                {
                    return storeLocation.OpenSubKey(key, false) != null;
                }
            }

            return false;
        }

        /// <summary>
        ///     RemoveAssociation
        /// </summary>
        /// <remarks>
        ///     There is still a application specific tree, but there is no way to globally remove this.
        /// </remarks>
        public static string RemoveAssociation(RegistryKey storeLocation, string progID)
        {
            if (storeLocation == null)
            {
                return "Store location not found";
            }

            // KeyExists also returns false for an empty ProgID, so DeleteSubKeyTree is never
            // called with an empty name.
            if (!KeyExists(storeLocation, progID))
            {
                return "progID Key not found";
            }

            try
            {
                // Only the ProgID tree is deleted. The extension key keeps pointing to a ProgID
                // that no longer exists.
                storeLocation.DeleteSubKeyTree(progID);
                return "File Association Removed";
            }
            catch (Exception e)
            {
                return e.Message;
            }
        }

        #endregion

        #region Internal

        private static RegistryKey getKey(RegistryKey rootKey, string keyName)
        {
            // The key is opened writable because the association is created beneath it.
            return rootKey.OpenSubKey(keyName, true);
        }

        private static string toShortPathName(string longName)
        {
            var s = new StringBuilder(1000);
            uint iSize = (uint)s.Capacity;
            // The return value is ignored. If the call fails or the path does not exist, the
            // builder stays empty and an empty string is returned. Without Kernel32 (Mono on
            // Unix) there are no short names, and the long name is used.
            try { GetShortPathName(longName, s, iSize); } catch (TypeLoadException) { return longName; }
            return s.ToString();
        }

        /// <summary>
        ///     Related to Per User settings
        ///     Opens the Software\Classes key of the current user
        /// </summary>
        public static RegistryKey CurrentUserClassesKey
        {
            get
            {
                RegistryKey HKCU = Registry.CurrentUser;
                RegistryKey cuSoftware = getKey(HKCU, "Software");
                // When Software cannot be opened, null is returned. SetAssociation then reports
                // that the storage location was not found.
                return cuSoftware == null ? cuSoftware : getKey(cuSoftware, "Classes");
            }
        }

        public static RegistryKey ClassesRootKey
        {
            get
            {
                RegistryKey HKCR = Registry.ClassesRoot;
                return HKCR;
            }
        }

        #endregion
    }
}
