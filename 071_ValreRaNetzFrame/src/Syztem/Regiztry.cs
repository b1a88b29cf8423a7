/*
 * Wraps the Windows registry. Static properties expose the standard root keys, and the methods
 * write, read, delete, create and list entries under a subkey path relative to the given root.
 * Write and Delete open the subkey writable, while Read and SubKeys open it read-only.
 */
using Microsoft.Win32;
using System;
using System.Collections.Specialized;
using System.Security;

namespace ValreRa.NetzFrame.Syztem
{
    [Serializable]
    [CLSCompliant(false)]
    public class Regiztry
    {
        public static RegistryKey ClassesRoot {
            get { return Registry.ClassesRoot; }
        }

        public static RegistryKey CurrentConfig {
            get { return Registry.CurrentConfig; }
        }

        public static RegistryKey CurrentUser {
            get { return Registry.CurrentUser; }
        }

        public static RegistryKey LocalMachine {
            get { return Registry.LocalMachine; }
        }

        public static RegistryKey PerformanceData {
            get { return Registry.PerformanceData; }
        }

        public static RegistryKey Users {
            get { return Registry.Users; }
        }

        public static void Write(RegistryKey regiztryKey, string subKey, string valueName, object value)
        {
            // A missing subkey is created, so writing to a new path also builds any intermediate
            // keys.
            RegistryKey sk1 = regiztryKey.OpenSubKey(subKey, true);
            if (sk1 == null)
                sk1 = regiztryKey.CreateSubKey(subKey);
            // CreateSubKey returns null when it fails, and in that case nothing is written.
            if (sk1 != null)
                sk1.SetValue(valueName, value);
        }

        /// <summary>
        /// Leaves value null when the subkey or value is missing. The key is opened read-only.
        /// </summary>
        public static void Read(RegistryKey regiztryKey, string subKey, string valueName, out object value)
        {
            value = null;

            RegistryKey sk1 = regiztryKey.OpenSubKey(subKey, false);
            if (sk1 != null)
                value = sk1.GetValue(valueName, null);
        }

        /// <summary>
        /// Regiztry.Delete delete a value in the specified key.
        /// </summary>
        public static void Delete(RegistryKey regiztryKey, string subKey, string valueName)
        {
            RegistryKey sk1 = regiztryKey.OpenSubKey(subKey, true);
            if (sk1 != null)
            {
                // Throws ArgumentException when valueName does not exist, whereas a missing subkey
                // is silently ignored.
                sk1.DeleteValue(valueName);
            }
        }
        
        /// <summary>
        /// Regiztry.Delete deletes a sub-key.
        /// </summary>
        public static void Delete(RegistryKey regiztryKey, string subKey)
        {
            // The true flag makes a missing subkey throw ArgumentException, and a subkey that
            // still has child keys cannot be removed this way.
            regiztryKey.DeleteSubKey(subKey, true);
        }

        /// <summary>
        /// Regiztry.Create creates a new subkey or opens: an existing subkey for write access.
        /// </summary>
        public static void Create(RegistryKey regiztryKey, string subKey)
        {
            regiztryKey.CreateSubKey(subKey);
        }

        /// <summary>
        /// Returns the names of the immediate child keys of subKey: an empty collection when it has
        /// none, or null when the subkey does not exist.
        /// </summary>
        public static StringCollection SubKeys(RegistryKey regiztryKey, string subKey)
        {
            var retVal = regiztryKey.OpenSubKey(subKey);
            StringCollection sc = new StringCollection();
            if (retVal != null)
            {
                sc.AddRange(retVal.GetSubKeyNames());
                return sc;
            }
            return null;
        }
    }
}
