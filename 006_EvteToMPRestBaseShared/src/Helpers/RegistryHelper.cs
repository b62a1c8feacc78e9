/*
 * Reads integer settings from HKEY_LOCAL_MACHINE, always in the 64-bit registry view, so 32-bit
 * and 64-bit processes see the same keys. Module settings are looked up first under the module's
 * own subkey, then under the shared modules key. Failing both, they fall back to a built-in
 * default, or to null for the debug level. Collector settings have a single key and a default.
 */
using Microsoft.EnterpriseManagement.HealthService;
using Microsoft.Win32;

namespace EvteTo.MP.RestBase.Shared.Helpers
{
    public static class RegistryHelper
    {
        /// <summary>
        /// Subkey paths end in a backslash so a module name can be appended directly.
        /// </summary>
        private const string BASE_PATH = @"software\jaltevel\evteto\";
        public const string BASE_PATH_COLLECTOR = BASE_PATH + "collector\\";
        public const string BASE_PATH_MODULES = BASE_PATH + @"client modules\";
        public const string COLLECTOR_MOBPAGESIZE = "MOBPageSize";
        public const string COLLECTOR_EMULATIONMODE = "EmulationMode";
        public const string MODULE_DEBUGLEVEL = "DebugLevel";
        public const string MODULE_PBPAGESIZE = "PBPageSize";
        public const string MODULE_TIMEOUT = "TimeOutSec";

        /// <summary>
        /// Defaults used when no parsable registry value exists; discovery modules get a timeout of
        /// 1800 and a page size of 0, other modules 360 and 350.
        /// </summary>
        private const int DEFAULT_COLLECTOR_EMULATIONMODE = 0;
        private const int DEFAULT_COLLECTOR_MOBPAGESIZE = 10;
        private const int DEFAULT_MODULE_PBPAGESIZE_DISCOVERY = 0;
        private const int DEFAULT_MODULE_TIMEOUT_DISCOVERY = 1800;
        private const int DEFAULT_MODULE_TIMEOUT = 360;
        private const int DEFAULT_MODULE_PBPAGESIZE = 350;

        public static object GetValue(string path, string property)
        {
            using (RegistryKey baseKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64))
            using (RegistryKey key = baseKey.OpenSubKey(path))
            {
                // Returns null when the subkey does not exist, and RegistryKey.GetValue returns
                // null for a missing value; each caller then gets a failed TryParse.
                return key?.GetValue(property);
            }
        }
        public static int? GetModuleDebugLevel(string moduleName)
        {
            // A value that is missing or does not parse as an int falls through to the next level.
            // A module value of "abc" lets the shared value win, while a DWORD value of 600 is
            // read as the text 600 and parses.
            if (int.TryParse(GetValue(BASE_PATH_MODULES + moduleName, MODULE_DEBUGLEVEL)?.ToString(), out int moduleValue))
                return moduleValue;
            if (int.TryParse(GetValue(BASE_PATH_MODULES, MODULE_DEBUGLEVEL)?.ToString(), out int generic))
                return generic;
            return null;
        }
        public static int GetModuleTimeOut(string moduleName, bool isDiscovery)
        {
            if (int.TryParse(GetValue(BASE_PATH_MODULES + moduleName, MODULE_TIMEOUT)?.ToString(), out int moduleValue))
                return moduleValue;
            if (int.TryParse(GetValue(BASE_PATH_MODULES, MODULE_TIMEOUT)?.ToString(), out int generic))
                return generic;
            return isDiscovery ? DEFAULT_MODULE_TIMEOUT_DISCOVERY : DEFAULT_MODULE_TIMEOUT;
        }
        public static int GetModulePBPageSize(string moduleName, bool isDiscovery)
        {
            if (int.TryParse(GetValue(BASE_PATH_MODULES + moduleName, MODULE_PBPAGESIZE)?.ToString(), out int moduleValue))
                return moduleValue;
            if (int.TryParse(GetValue(BASE_PATH_MODULES, MODULE_PBPAGESIZE)?.ToString(), out int generic))
                return generic;
            return isDiscovery ? DEFAULT_MODULE_PBPAGESIZE_DISCOVERY : DEFAULT_MODULE_PBPAGESIZE;
        }

        public static int GetCollectorEmulationMode()
        {
            if (int.TryParse(GetValue(BASE_PATH_COLLECTOR, COLLECTOR_EMULATIONMODE)?.ToString(), out int value))
                return value;
            else
                return DEFAULT_COLLECTOR_EMULATIONMODE;
        }
        public static int GetCollectorMobPageSize()
        {
            if (int.TryParse(GetValue(BASE_PATH_COLLECTOR, COLLECTOR_MOBPAGESIZE)?.ToString(), out int value))
                return value;
            else
                return DEFAULT_COLLECTOR_MOBPAGESIZE;
        }
    }
}
