/*
 * Stores per-user settings in the registry under HKEY_CURRENT_USER\Software\MB-Comm and exposes
 * them as static properties, grouped in nested classes. Top-level and Paths values go through
 * GetValue and SetValue, which open the base key directly on each call. Mimic and Caltelio.Port
 * open subkeys beneath the cached RegistryKey handle and close those subkey handles after use.
 * Most getters return 0, false or null when a key or value is missing, and setters create any
 * missing key, so callers need no setup or call order.
 */
using System;
using Microsoft.Win32;
using System.IO.Ports;

namespace MBUtils
{
    /// <remarks>
    /// generic values will be stored straight at MB-Comm\
    /// </remarks>
    public class Options
    {
        /// <summary>
        /// The path is under HKEY_CURRENT_USER, so each Windows user keeps separate settings.
        /// Generic values sit directly here, while the mirror port and the embosser port use the
        /// subkeys "Mimic" and "Caltelio\Port".
        /// </summary>
        private const string MBCOMM_REGISTRY_KEY_NAME = @"Software\MB-Comm";
        private const string MIMIC_REGISTRY_KEY_NAME = "Mimic";
        /// <summary>
        /// Every Caltelio.Port accessor appends "\Port" to this name, so the shown code writes
        /// values only under Caltelio\Port and never on Caltelio itself.
        /// </summary>
        private const string MB_REGISTRY_KEY_NAME = "Caltelio";
        /// <summary>
        /// This handle is opened with write access on first use and kept for the life of the
        /// process. Callers must not close it, or the cache would hand out a closed key. GetValue
        /// and SetValue leave their own handles to the key open too: under Mono, closing any
        /// handle to a key closes this one as well.
        /// </summary>
        private static RegistryKey MBCommKey;

        /// <summary>
        /// Retrieve a key for a new subkey in HKEY_CURRENT_USER\Software\MB-Comm\..
        /// this will force the creation of this registry branch
        /// </summary>
        public static RegistryKey RegistryKey
        {
            get
            {
                // CreateSubKey opens the key if it exists or creates it otherwise, so the first
                // access on a fresh profile still returns a usable writable handle.
                if (MBCommKey == null)
                {
                    MBCommKey = Registry.CurrentUser.CreateSubKey(MBCOMM_REGISTRY_KEY_NAME);
                }
                return MBCommKey;
            }
        }

        /// <summary>
        /// Opens read-only and returns null both when the base key is absent and when the named
        /// value is missing, so callers treat both cases as unset.
        /// </summary>
        private static object GetValue(string name)
        {
            RegistryKey key = Registry.CurrentUser.OpenSubKey(MBCOMM_REGISTRY_KEY_NAME);
            if (key != null)
            {
                return key.GetValue(name);
            }
            return null;
        }

        /// <summary>
        /// Creating the key when absent lets the first save on a fresh profile succeed.
        /// RegistryKey.SetValue picks the stored kind from the runtime type: a boxed int becomes a
        /// DWORD and a string becomes a String value.
        /// </summary>
        private static void SetValue(string name, object value)
        {
            RegistryKey key = Registry.CurrentUser.CreateSubKey(MBCOMM_REGISTRY_KEY_NAME);
            if (key != null)
            {
                key.SetValue(name, value);
            }
        }

        public static int InterfaceLanguage
        {
            get
            {
                object o = GetValue("InterfaceLanguage");
                // Convert.ToInt32 accepts the stored DWORD and also a numeric string, so a value
                // kept as text "2" still reads back as 2. A missing value gives 0.
                if (o != null) return Convert.ToInt32(o);
                return 0;
            }
            set
            {
                SetValue("InterfaceLanguage", value);
            }
        }

        public static string TerminalFont
        {
            get
            {
                // The value name is "Fonts", not the property name. An unset value gives null.
                object obj = GetValue("Fonts");
                if (obj != null) return Convert.ToString(obj);
                return null;
            }
            set
            {
                SetValue("Fonts", value);
            }
        }

        /// <summary>
        /// These paths are plain values on the base key rather than in a subkey, so their names
        /// share one namespace with InterfaceLanguage and Fonts.
        /// </summary>
        public class Paths
        {
            private static string GetStringValue(string name)
            {
                object obj = GetValue(name);
                if (obj == null) return null;
                return obj.ToString();
            }

            public static string EmbossPath
            {
                get
                {
                    // Same null-on-missing rule as GetStringValue, written inline, as in
                    // SaveTextPath.
                    object obj = GetValue("EmbossPath");
                    if (obj != null) return obj.ToString();
                    return null;
                }
                set
                {
                    SetValue("EmbossPath", value);
                }
            }

            public static string SendFilePath
            {
                get
                {
                    return GetStringValue("SendFilePath");
                }
                set
                {
                    SetValue("SendFilePath", value);
                }
            }

            public static string SaveTextPath
            {
                get
                {
                    object obj = GetValue("SaveTextPath");
                    if (obj == null) return null;
                    return obj.ToString();
                }
                set
                {
                    SetValue("SaveTextPath", value);
                }
            }

            public static string SoftwarePath
            {
                get
                {
                    return GetStringValue("SoftwarePath");
                }
                set
                {
                    SetValue("SoftwarePath", value);
                }
            }

            public static string SoundsPath
            {
                get
                {
                    return GetStringValue("SoundsPath");
                }
                set
                {
                    SetValue("SoundsPath", value);
                }
            }

            public static string BootloaderPath
            {
                get
                {
                    return GetStringValue("BootloaderPath");
                }
                set
                {
                    SetValue("BootloaderPath", value);
                }
            }
        }

        public class Mimic
        {
            public static string PortName
            {
                get
                {
                    // Opening through the cached handle gives a read-only subkey. If the Mimic
                    // subkey is absent, the result is null and the getter returns a null name.
                    RegistryKey key = RegistryKey.OpenSubKey(MIMIC_REGISTRY_KEY_NAME);
                    string name;
                    if (key != null)
                    {
                        name = key.GetValue("Port").ToString();
                        // Only the subkey handle is closed here. The cached parent handle stays
                        // open for later calls.
                        key.Close();
                    }
                    else
                    {
                        name = null;
                    }
                    return name;
                }
                set
                {
                    // CreateSubKey returns a writable handle and creates Mimic on first use.
                    RegistryKey key = RegistryKey.CreateSubKey(MIMIC_REGISTRY_KEY_NAME);
                    key.SetValue("Port", value);
                    key.Close();
                }
            }
        }

        public class Caltelio
        {
            public class Port
            {
                /// <summary>
                /// Same fallback rule as the outer GetValue, but it reads from Caltelio\Port
                /// under the cached key.
                /// </summary>
                private static object GetValue(string name)
                {
                    // The path is relative to the cached key, so it resolves to
                    // HKEY_CURRENT_USER\Software\MB-Comm\Caltelio\Port.
                    RegistryKey key = RegistryKey.OpenSubKey(MB_REGISTRY_KEY_NAME + @"\Port");
                    if (key != null)
                    {
                        object o = key.GetValue(name);
                        key.Close();
                        return o;
                    }
                    return null;
                }

                private static void SetValue(string name, object value)
                {
                    // A null value is ignored, so any earlier stored value stays in place. Only
                    // Name can pass null here, because BaudRate and USBReliableTransfer always box
                    // a value.
                    if (value == null) return;
                    RegistryKey key = RegistryKey.CreateSubKey(MB_REGISTRY_KEY_NAME + @"\Port");
                    if (key != null)
                    {
                        key.SetValue(name, value);
                        key.Close();
                    }
                }

                public static int BaudRate
                {
                    get
                    {
                        object o = GetValue("BaudRate");
                        // Reads as 0 both when the Port subkey is missing and when the value is
                        // missing.
                        if (o != null) return Convert.ToInt32(o);
                        return 0;
                    }
                    set
                    {
                        SetValue("BaudRate", value);
                    }
                }

                public static string Name
                {
                    get
                    {
                        object o = GetValue("Name");
                        if (o != null) return Convert.ToString(o);
                        return null;
                    }
                    set
                    {
                        SetValue("Name", value);
                    }
                }

                /// <summary>
                /// This property bypasses the helper SetValue, which skips null. That lets
                /// assigning null delete the stored value instead of leaving the old one.
                /// </summary>
                public static Parity? Parity
                {
                    get
                    {
                        RegistryKey key = RegistryKey.OpenSubKey(MB_REGISTRY_KEY_NAME + @"\Port");
                        if (key != null)
                        {
                            object o = key.GetValue("Parity");
                            key.Close();
                            // A missing value gives null, as for StopBits.
                            if (o == null) return null;
                            // The enum is stored as its integer value. For example, Parity.Even is
                            // written as DWORD 2 and read back here as 2, then cast. The cast does
                            // not check the number, so any stored integer yields a Parity value.
                            return (Parity)Convert.ToInt32(o);
                        }
                        return null;
                    }
                    set
                    {
                        RegistryKey key = RegistryKey.CreateSubKey(MB_REGISTRY_KEY_NAME + @"\Port");
                        if (key != null)
                        {
                            if (value == null)
                            {
                                // Null removes the stored value, if any, rather than writing
                                // it. RegistryKey.SetValue rejects a null value.
                                key.DeleteValue("Parity", false);
                            }
                            else
                            {
                                // The cast turns the nullable enum into a nullable int. The boxed
                                // int is stored as a DWORD, not as the enum name.
                                key.SetValue("Parity", (int?)value);
                            }
                            key.Close();
                        }
                    }
                }

                public static StopBits? StopBits
                {
                    get
                    {
                        RegistryKey key = RegistryKey.OpenSubKey(MB_REGISTRY_KEY_NAME + @"\Port");
                        // A missing Port subkey and a missing StopBits value both yield null.
                        if (key == null) return null;
                        object o = key.GetValue("StopBits");
                        key.Close();
                        if (o == null) return null;
                        // For example, StopBits.One is written as 1 and read back as 1, then cast
                        // back to the enum.
                        return (StopBits)Convert.ToInt32(o);
                    }
                    set
                    {
                        RegistryKey key = RegistryKey.CreateSubKey(MB_REGISTRY_KEY_NAME + @"\Port");
                        if (key != null)
                        {
                            // Null removes the stored value, as for Parity.
                            if (value == null) key.DeleteValue("StopBits", false);
                            else key.SetValue("StopBits", (int?)value);
                            key.Close();
                        }
                    }
                }

                public static bool USBReliableTransfer
                {
                    get
                    {
                        object o = GetValue("USBReliableTransfer");
                        // Convert.ToBoolean on the stored DWORD maps 0 to false and any nonzero
                        // value to true. A missing value reads as false.
                        if (o != null) return Convert.ToBoolean(o);
                        return false;
                    }
                    set
                    {
                        // The flag is stored as 1 or 0 through the helper, so it becomes a DWORD
                        // rather than the string "True" or "False".
                        SetValue("USBReliableTransfer", Convert.ToInt32(value));
                    }
                }
            }
        }
    }
}
