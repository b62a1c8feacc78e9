/*
 * Holds the property names and dotted property paths the client sends as string keys, plus one
 * getter per object kind that returns that kind's full top-level property list. Nested paths are
 * built by joining segments with "." at compile time. The list getters reuse the single-segment
 * constants, so changing a base value changes every path and list that includes it. Because every
 * member is a const, other assemblies copy the values when they compile, so a changed value only
 * reaches them after they are rebuilt.
 */
using System;

namespace EvteTo.MP.RestBase.Client.Constants
{
    /// <summary>
    /// Single-segment names come first, then dotted paths grouped by the object they describe, then
    /// the per-kind lists; the value, not the constant name, is the text sent, so
    /// PERFORMANCE_COUNTER carries "perfCounter" and SENSOR_INFO carries "numericSensorInfo".
    /// </summary>
    public static class EvteToProperties
    {
        /// <summary>
        /// Each value is case-sensitive text matched exactly; RESOURCES is the one base value
        /// starting with a capital letter, so lower-casing it would change what gets matched.
        /// </summary>
        public const string ACTION_HISTORY = "actionHistory";
        public const string ALARM_ACTIONS_ENABLED = "alarmActionsEnabled";
        public const string AVAILABLE_FIELD = "availableField";
        public const string BROWSER = "browser";
        public const string CAPABILITY = "capability";
        public const string CHILD_CONFIGURATION = "childConfiguration";
        public const string CHILD_ENTITY = "childEntity";
        public const string CHILD_TYPE = "childType";
        public const string CONFIG = "config";
        public const string CONFIG_ISSUE = "configIssue";
        public const string CONFIG_MANAGER = "configManager";
        public const string CONFIG_STATUS = "configStatus";
        public const string CONFIGURATION = "configuration";
        public const string CONFIGURATION_EX = "configurationEx";
        public const string CUSTOM_VALUE = "customValue";
        public const string DATASTORE = "datastore";
        public const string DATASTORE_BROWSER = "datastoreBrowser";
        public const string DATASTORE_FOLDER = "datastoreFolder";
        public const string DECLARED_ALARM_STATE = "declaredAlarmState";
        public const string DISABLED_METHOD = "disabledMethod";
        public const string DRS_FAULT = "drsFault";
        public const string DRS_RECOMMENDATION = "drsRecommendation";
        public const string EFFECTIVE_ROLE = "effectiveRole";
        public const string ENVIRONMENT_BROWSER = "environmentBrowser";
        public const string HARDWARE = "hardware";
        public const string GUEST = "guest";
        public const string GUEST_HEARTBEAT_STATUS = "guestHeartbeatStatus";
        public const string HOST = "host";
        public const string HOST_FOLDER = "hostFolder";
        public const string INFO = "info";
        public const string IORM_CONFIGURATION = "iormConfiguration";
        public const string KEY = "key";
        public const string LAYOUT = "layout";
        public const string LAYOUT_EX = "layoutEx";
        public const string LICENSABLE_RESOURCE = "licensableResource";
        public const string MIGRATION_HISTORY = "migrationHistory";
        public const string NAME = "name";
        public const string NETWORK = "network";
        public const string NETWORK_FOLDER = "networkFolder";
        public const string NETWORK_RESOURCE_POOL = "networkResourcePool";
        public const string OWNER = "owner";
        public const string OVERALL_STATUS = "overallStatus";
        public const string PARENT = "parent";
        public const string PARENT_V_APP = "parentVApp";
        public const string PERFORMANCE_COUNTER = "perfCounter";
        public const string PERMISSION = "permission";
        public const string PORT_GROUP = "portgroup";
        public const string PORT_KEYS = "portKeys";
        public const string RECENT_TASK = "recentTask";
        public const string RECOMMENDATION = "recommendation";
        public const string RESOURCES = "Resources";
        public const string RESOURCE_CONFIG = "resourceConfig";
        public const string RESOURCE_POOL = "resourcePool";
        public const string ROOT_SNAPSHOT = "rootSnapshot";
        public const string RUNTIME = "runtime";
        public const string SENSOR_INFO = "numericSensorInfo";
        public const string SNAPSHOT = "snapshot";
        public const string STORAGE = "storage";
        public const string SUMMARY = "summary";
        public const string SYSTEM_RESOURCES = "systemResources";
        public const string TAG = "tag";
        public const string TRIGGERED_ALARM_STATE = "triggeredAlarmState";
        public const string UUID = "uuid";
        public const string VALUE = "value";
        public const string VM = "vm";
        public const string VM_FOLDER = "vmFolder";

        /// <summary>
        /// Paths join segments with "." from the left, so this becomes "runtime.connectionState";
        /// the same pattern gives RUNTIME_HOST = "runtime.host".
        /// </summary>
        public const string HOST_RUNTIME_CONNECTION_STATE = RUNTIME + "." + "connectionState";
        /// <summary>
        /// Holds the same text as SUMMARY, so the two can be used interchangeably; it exists as a
        /// separate prefix for the host summary paths below.
        /// </summary>
        public const string HOST_SUMMARY = "summary";
        public const string HOST_SUMMARY_HARDWARE = HOST_SUMMARY + "." + HARDWARE;
        public const string RUNTIME_HOST = RUNTIME + "." + HOST;
        public const string RUNTIME_POWERSTATE = RUNTIME + "." + "powerState";
        /// <summary>
        /// The segments yield "runtime.healthSystemRuntime.systemHealthInfo"; the next constant
        /// repeats those literals rather than reusing this one, so a rename has to be made in both.
        /// </summary>
        public const string RUNTIME_HEALTH_SYSTEM_INFO = RUNTIME + "." + "healthSystemRuntime" + "." + "systemHealthInfo";
        /// <summary>
        /// Traced, this gives "runtime.healthSystemRuntime.systemHealthInfo.numericSensorInfo",
        /// whose last segment equals SENSOR_INFO's value.
        /// </summary>
        public const string RUNTIME_HEALTH_SYSTEM_INFO_SENSOR = RUNTIME + "." + "healthSystemRuntime" + "." + "systemHealthInfo" + "." + "numericSensorInfo";
        /// <summary>
        /// Gives "runtime.healthSystemRuntime.hardwareStatusInfo.cpuStatusInfo"; the memory path
        /// below differs only in its final segment.
        /// </summary>
        public const string RUNTIME_HEALTH_SYSTEM_HARDWARE_INFO_CPU = RUNTIME + "." + "healthSystemRuntime" + "." + "hardwareStatusInfo" + "." + "cpuStatusInfo";
        public const string RUNTIME_HEALTH_SYSTEM_HARDWARE_INFO_MEMORY = RUNTIME + "." + "healthSystemRuntime" + "." + "hardwareStatusInfo" + "." + "memoryStatusInfo";
        /// <summary>
        /// These config paths spell out "config" and "network" as literals instead of using CONFIG
        /// and NETWORK, so changing those constants leaves these paths unchanged; this one is
        /// "config.network.pnic".
        /// </summary>
        public const string CONFIG_NETWORK_PNIC = "config" + "." + "network" + "." + "pnic";
        public const string CONFIG_NETWORK_DNSCONFIG = "config" + "." + "network" + "." + "dnsConfig";
        public const string CONFIG_SERVICE = "config" + "." + "service";
        public const string CONFIG_PRODUCT = "config" + "." + "product";

        /// <summary>
        /// Same text as HARDWARE; it serves as the prefix for the host hardware paths, for example
        /// HOST_HARDWARE_MEMORYSIZE = "hardware.memorySize".
        /// </summary>
        public const string HOST_HARDWARE = "hardware";
        public const string HOST_HARDWARE_MEMORYSIZE = HOST_HARDWARE + "." + "memorySize";
        public const string HOST_HARDWARE_BIOSINFO = HOST_HARDWARE + "." + "biosInfo";
        public const string HOST_HARDWARE_CPUFEATURE = HOST_HARDWARE + "." + "cpuFeature";
        public const string HOST_HARDWARE_CPUINFO = HOST_HARDWARE + "." + "cpuInfo";
        public const string HOST_HARDWARE_CPUPKG = HOST_HARDWARE + "." + "cpuPkg";
        public const string HOST_HARDWARE_CPUPOWERMANAGEMENT = HOST_HARDWARE + "." + "cpuPowerManagementInfo";
        public const string HOST_HARDWARE_NUMAINFO = HOST_HARDWARE + "." + "numaInfo";
        public const string HOST_HARDWARE_PCI = HOST_HARDWARE + "." + "pciDevice";
        public const string HOST_HARDWARE_RELIABLEMEMORYINFO = HOST_HARDWARE + "." + "reliableMemoryInfo";
        public const string HOST_HARDWARE_SMCPRESENT = HOST_HARDWARE + "." + "smcPresent";
        public const string HOST_HARDWARE_SYSTEMINFO = HOST_HARDWARE + "." + "systemInfo";
        /// <summary>
        /// Three segments deep: "hardware.systemInfo.otherIdentifyingInfo", nested under the path
        /// held by HOST_HARDWARE_SYSTEMINFO.
        /// </summary>
        public const string HOST_HARDWARE_SYSTEMINFO_OTHERIDENTIFYINGINFO = HOST_HARDWARE + "." + "systemInfo" + "." + "otherIdentifyingInfo";

        /// <summary>
        /// Unlike the RUNTIME_HEALTH_* paths, this one starts at "summary", giving
        /// "summary.runtime.healthSystemRuntime.hardwareStatusInfo.storageStatusInfo".
        /// </summary>
        public const string HOST_SUMMARY_RUNTIME_HEALTH_SYSTEM_HARDWARE_INFO_STORAGE = "summary" + "." + "runtime" + "." + "healthSystemRuntime" + "." + "hardwareStatusInfo" + "." + "storageStatusInfo";

        /// <summary>
        /// Same text as SUMMARY and HOST_SUMMARY; the VM summary paths hang off it, for example
        /// VM_SUMMARY_QUICKSTATS = "summary.quickStats".
        /// </summary>
        public const string VM_SUMMARY = "summary";
        public const string VM_SUMMARY_STORAGE = VM_SUMMARY + "." + STORAGE;
        public const string VM_SUMMARY_QUICKSTATS = VM_SUMMARY + "." + "quickStats";
        public const string VM_SUMMARY_CONFIG = VM_SUMMARY + "." + "config";
        public const string VM_SUMMARY_RUNTIME = VM_SUMMARY + "." + "runtime";
        /// <summary>
        /// Same text as CONFIG, kept as a separate name for VM lookups.
        /// </summary>
        public const string VM_CONFIG = "config";
        /// <summary>
        /// Starts from STORAGE rather than VM_SUMMARY, so it reads "storage.perDatastoreUsage",
        /// while VM_SUMMARY_STORAGE reads "summary.storage".
        /// </summary>
        public const string VM_STORAGE_DATASTORE_USAGE = STORAGE + "." + "perDatastoreUsage";
        /// <summary>
        /// These constants only alias base names with no added segment, so each equals its source:
        /// VM_RESOURCE_CONFIG is "resourceConfig" and VM_GUEST_INFO is "guest".
        /// </summary>
        public const string VM_RESOURCE_CONFIG = RESOURCE_CONFIG;
        public const string VM_GUEST_INFO = GUEST;
        public const string VM_GUEST_INFO_DISK = GUEST + "." + "disk";
        public const string VM_SNAPSHOT = SNAPSHOT;
        public const string VM_ROOT_SNAPSHOT = ROOT_SNAPSHOT;
        /// <summary>
        /// VM_SNAPSHOT_CURRENT gives "snapshot.currentSnapshot" and VM_ROOT_SNAPSHOT_LIST gives
        /// "snapshot.rootSnapshotList"; the latter is nested under "snapshot", unlike the top-level
        /// ROOT_SNAPSHOT.
        /// </summary>
        public const string VM_SNAPSHOT_CURRENT = SNAPSHOT + "." + "currentSnapshot";
        public const string VM_ROOT_SNAPSHOT_LIST = SNAPSHOT + "." + "rootSnapshotList";

        public const string RUNTIME_MAX_CPU_USAGE = RUNTIME + "." + "maxCpuUsage";
        public const string RUNTIME_MAX_MEMORY_USAGE = RUNTIME + "." + "maxMemoryUsage";
        /// <summary>
        /// Gives "summary.quickStats.hostMemoryUsage"; the "quickStats" segment is written inline
        /// rather than shared with VM_SUMMARY_QUICKSTATS.
        /// </summary>
        public const string HOST_SUMMARY_QUICKSTATS_MEMORY_USAGE = HOST_SUMMARY + "." + "quickStats" + "." + "hostMemoryUsage";
        /// <summary>
        /// The allocation paths are built on RESOURCE_CONFIG, so this one is
        /// "resourceConfig.cpuAllocation.limit"; the memory versions differ only in the second
        /// segment.
        /// </summary>
        public const string RESOURCECONFIG_CPU_ALLOCATION_LIMIT = RESOURCE_CONFIG + "." + "cpuAllocation" + "." + "limit";
        public const string RESOURCECONFIG_CPU_ALLOCATION_RESERVATION = RESOURCE_CONFIG + "." + "cpuAllocation" + "." + "reservation";
        /// <summary>
        /// "shares" appears twice on purpose in the concatenation, giving
        /// "resourceConfig.cpuAllocation.shares.shares"; dropping one would address the outer
        /// segment rather than the inner one.
        /// </summary>
        public const string RESOURCECONFIG_CPU_ALLOCATION_SHARES = RESOURCE_CONFIG + "." + "cpuAllocation" + "." + "shares" + "." + "shares";
        public const string RESOURCECONFIG_CPU_ALLOCATION_OVERHEAD_LIMIT = RESOURCE_CONFIG + "." + "cpuAllocation" + "." + "overheadLimit";
        public const string RESOURCECONFIG_MEMORY_ALLOCATION_LIMIT = RESOURCE_CONFIG + "." + "memoryAllocation" + "." + "limit";
        public const string RESOURCECONFIG_MEMORY_ALLOCATION_RESERVATION = RESOURCE_CONFIG + "." + "memoryAllocation" + "." + "reservation";
        public const string RESOURCECONFIG_MEMORY_ALLOCATION_SHARES = RESOURCE_CONFIG + "." + "memoryAllocation" + "." + "shares" + "." + "shares";
        public const string RESOURCECONFIG_MEMORY_ALLOCATION_OVERHEAD_LIMIT = RESOURCE_CONFIG + "." + "memoryAllocation" + "." + "overheadLimit";

        /// <summary>
        /// Every ALL_* getter builds a new array on each call, so a caller can change or reorder
        /// the result without affecting later calls or other callers. Each list holds only
        /// single-segment names, never dotted paths.
        /// </summary>
        public static String[] ALL_DATACENTER_PROPERTIES
        {
            get
            {

                // Like every list here, it contains the sixteen names shared by all nine lists
                // (alarm, field, config issue and status, custom value, declared and triggered
                // alarm state, disabled method, effective role, name, overall status, parent,
                // permission, recent task, tag, value), plus the entries specific to this kind.
                return new String[]
                {
                    ALARM_ACTIONS_ENABLED,
                    AVAILABLE_FIELD,
                    CONFIG_ISSUE,
                    CONFIG_STATUS,
                    CONFIGURATION,
                    CUSTOM_VALUE,
                    DATASTORE,
                    DATASTORE_FOLDER,
                    DECLARED_ALARM_STATE,
                    DISABLED_METHOD,
                    EFFECTIVE_ROLE,
                    HOST_FOLDER,
                    NAME,
                    NETWORK,
                    NETWORK_FOLDER,
                    OVERALL_STATUS,
                    PARENT,
                    PERMISSION,
                    RECENT_TASK,
                    TAG,
                    TRIGGERED_ALARM_STATE,
                    VALUE,
                    VM_FOLDER
                };
            }
        }

        /// <summary>
        /// Specific entries here include BROWSER, INFO, IORM_CONFIGURATION, HOST and VM, added to
        /// the shared set.
        /// </summary>
        public static String[] ALL_DATASTORE_PROPERTIES
        {
            get
            {
                return new String[]
                {
                    ALARM_ACTIONS_ENABLED,
                    AVAILABLE_FIELD,
                    BROWSER,
                    CAPABILITY,
                    CONFIG_ISSUE,
                    CONFIG_STATUS,
                    CUSTOM_VALUE,
                    DECLARED_ALARM_STATE,
                    DISABLED_METHOD,
                    EFFECTIVE_ROLE,
                    HOST,
                    INFO,
                    IORM_CONFIGURATION,
                    NAME,
                    OVERALL_STATUS,
                    PARENT,
                    PERMISSION,
                    RECENT_TASK,
                    SUMMARY,
                    TAG,
                    TRIGGERED_ALARM_STATE,
                    VALUE,
                    VM
                };
            }
        }

        /// <summary>
        /// Uses the base CONFIG, HARDWARE and SUMMARY constants rather than the HOST_* aliases; the
        /// values are the same, so the result does not change.
        /// </summary>
        public static String[] ALL_HOST_PROPERTIES
        {
            get
            {
                return new String[]
                {
                    ALARM_ACTIONS_ENABLED,
                    AVAILABLE_FIELD,
                    CAPABILITY,
                    CONFIG,
                    CONFIG_ISSUE,
                    CONFIG_MANAGER,
                    CONFIG_STATUS,
                    CUSTOM_VALUE,
                    DATASTORE,
                    DATASTORE_BROWSER,
                    DECLARED_ALARM_STATE,
                    DISABLED_METHOD,
                    EFFECTIVE_ROLE,
                    HARDWARE,
                    LICENSABLE_RESOURCE,
                    NAME,
                    NETWORK,
                    OVERALL_STATUS,
                    PARENT,
                    PERMISSION,
                    RECENT_TASK,
                    RUNTIME,
                    SUMMARY,
                    SYSTEM_RESOURCES,
                    TAG,
                    TRIGGERED_ALARM_STATE,
                    VALUE,
                    VM
                };
            }
        }

        /// <summary>
        /// This list has no VM entry; it adds guest, layout, snapshot, storage and resource entries
        /// to the shared set.
        /// </summary>
        public static String[] ALL_VM_PROPERTIES
        {
            get
            {
                return new String[]
            {
                ALARM_ACTIONS_ENABLED,
                AVAILABLE_FIELD,
                CAPABILITY,
                CONFIG,
                CONFIG_ISSUE,
                CONFIG_STATUS,
                CUSTOM_VALUE,
                DATASTORE,
                DECLARED_ALARM_STATE,
                DISABLED_METHOD,
                EFFECTIVE_ROLE,
                ENVIRONMENT_BROWSER,
                GUEST,
                GUEST_HEARTBEAT_STATUS,
                LAYOUT,
                LAYOUT_EX,
                NAME,
                NETWORK,
                OVERALL_STATUS,
                PARENT,
                PARENT_V_APP,
                PERMISSION,
                RECENT_TASK,
                RESOURCE_CONFIG,
                RESOURCE_POOL,
                ROOT_SNAPSHOT,
                RUNTIME,
                SNAPSHOT,
                STORAGE,
                SUMMARY,
                TAG,
                TRIGGERED_ALARM_STATE,
                VALUE
            };
            }
        }


        /// <summary>
        /// The only extras beyond the shared set are CHILD_ENTITY and CHILD_TYPE.
        /// </summary>
        public static String[] ALL_FOLDER_PROPERTIES
        {
            get
            {
                return new String[]
            {
                ALARM_ACTIONS_ENABLED,
                AVAILABLE_FIELD,
                CHILD_ENTITY,
                CHILD_TYPE,
                CONFIG_ISSUE,
                CONFIG_STATUS,
                CUSTOM_VALUE,
                DECLARED_ALARM_STATE,
                DISABLED_METHOD,
                EFFECTIVE_ROLE,
                NAME,
                OVERALL_STATUS,
                PARENT,
                PERMISSION,
                RECENT_TASK,
                TAG,
                TRIGGERED_ALARM_STATE,
                VALUE
            };
            }
        }

        /// <summary>
        /// Adds CHILD_CONFIGURATION, OWNER and RESOURCE_POOL alongside CONFIG, RUNTIME and SUMMARY.
        /// </summary>
        public static String[] ALL_RESOURCEPOOL_PROPERTIES
        {
            get
            {

                return new String[]
                {
                    ALARM_ACTIONS_ENABLED,
                    AVAILABLE_FIELD,
                    CHILD_CONFIGURATION,
                    CONFIG,
                    CONFIG_ISSUE,
                    CONFIG_STATUS,
                    CUSTOM_VALUE,
                    DECLARED_ALARM_STATE,
                    DISABLED_METHOD,
                    EFFECTIVE_ROLE,
                    NAME,
                    OVERALL_STATUS,
                    OWNER,
                    PARENT,
                    PERMISSION,
                    RECENT_TASK,
                    RESOURCE_POOL,
                    RUNTIME,
                    SUMMARY,
                    TAG,
                    TRIGGERED_ALARM_STATE,
                    VALUE,
                    VM
                };
            }
        }

        /// <summary>
        /// The only list that begins with ACTION_HISTORY and the only one carrying the DRS,
        /// migration and recommendation entries.
        /// </summary>
        public static String[] ALL_CLUSTERCOMPUTERESOURCE_PROPERTIES
        {
            get
            {
                return new String[]
                {
                    ACTION_HISTORY,
                    ALARM_ACTIONS_ENABLED,
                    AVAILABLE_FIELD,
                    CONFIG_ISSUE,
                    CONFIG_STATUS,
                    CONFIGURATION,
                    CONFIGURATION_EX,
                    CUSTOM_VALUE,
                    DATASTORE,
                    DECLARED_ALARM_STATE,
                    DISABLED_METHOD,
                    DRS_FAULT,
                    DRS_RECOMMENDATION,
                    EFFECTIVE_ROLE,
                    ENVIRONMENT_BROWSER,
                    HOST,
                    MIGRATION_HISTORY,
                    NAME,
                    NETWORK,
                    OVERALL_STATUS,
                    PARENT,
                    PERMISSION,
                    RECENT_TASK,
                    RECOMMENDATION,
                    RESOURCE_POOL,
                    TAG,
                    TRIGGERED_ALARM_STATE,
                    VALUE
                };
            }
        }

        /// <summary>
        /// Includes UUID, PORT_GROUP and NETWORK_RESOURCE_POOL on top of the shared set.
        /// </summary>
        public static String[] ALL_DISTRIBUTEDVIRTUALSWITCH_PROPERTIES
        {
            get
            {
                return new String[]
                {
                    ALARM_ACTIONS_ENABLED,
                    AVAILABLE_FIELD,
                    CAPABILITY,
                    CONFIG,
                    CONFIG_ISSUE,
                    CONFIG_STATUS,
                    CUSTOM_VALUE,
                    DECLARED_ALARM_STATE,
                    DISABLED_METHOD,
                    EFFECTIVE_ROLE,
                    NAME,
                    NETWORK_RESOURCE_POOL,
                    OVERALL_STATUS,
                    PARENT,
                    PERMISSION,
                    PORT_GROUP,
                    RECENT_TASK,
                    RUNTIME,
                    SUMMARY,
                    TAG,
                    TRIGGERED_ALARM_STATE,
                    UUID,
                    VALUE
                };
            }
        }

        /// <summary>
        /// The only list carrying KEY and PORT_KEYS; it also lists HOST and VM.
        /// </summary>
        public static String[] ALL_DISTRIBUTEDVIRTUALPORTGROUP_PROPERTIES
        {
            get
            {
                return new String[]
                {
                    ALARM_ACTIONS_ENABLED,
                    AVAILABLE_FIELD,
                    CONFIG,
                    CONFIG_ISSUE,
                    CONFIG_STATUS,
                    CUSTOM_VALUE,
                    DECLARED_ALARM_STATE,
                    DISABLED_METHOD,
                    EFFECTIVE_ROLE,
                    HOST,
                    KEY,
                    NAME,
                    OVERALL_STATUS,
                    PARENT,
                    PERMISSION,
                    PORT_KEYS,
                    RECENT_TASK,
                    SUMMARY,
                    TAG,
                    TRIGGERED_ALARM_STATE,
                    VALUE,
                    VM
                };
            }
        }

    }
}
