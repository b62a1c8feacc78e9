using System.Collections.Generic;
using System.Linq;

namespace EvteTo.MP.RestBase.Client.Model
{
    /// <summary>
    /// Represents a host in the esxi environment.
    /// </summary>
    /// <seealso cref="EvteTo.MP.RestBase.Client.Model.EvteToBaseObject" />
    public class Host:EvteToBaseObject
    {
        public Host(VimApi_51.ObjectContent obj) : base(obj)
        {
            // Enum-valued properties are stored as their ToString text; a missing property leaves
            // the string null.
            PowerState = _objectContent.propSet.FirstOrDefault(x => x.name == "runtime.powerState")?.val?.ToString();
            ConnectionState = _objectContent.propSet.FirstOrDefault(x => x.name == "runtime.connectionState")?.val?.ToString();
            ConfigStatus = _objectContent.propSet.FirstOrDefault(x => x.name == "configStatus")?.val?.ToString();
            // Each property is found by its exact property-path name. The name must match the path
            // that was requested, or the value is silently null.
            SystemHealthInfo = _objectContent.propSet.FirstOrDefault(x => x.name == "runtime.healthSystemRuntime.systemHealthInfo")?.val as VimApi_51.HostSystemHealthInfo;
            // This is read as a separate path, not taken from SystemHealthInfo, so it is null
            // unless that path was requested.
            NumericSensorInfo = _objectContent.propSet.FirstOrDefault(x => x.name == "runtime.healthSystemRuntime.systemHealthInfo.numericSensorInfo")?.val as VimApi_51.HostNumericSensorInfo[];
            CpuStatusInfo = _objectContent.propSet.FirstOrDefault(x => x.name == "runtime.healthSystemRuntime.hardwareStatusInfo.cpuStatusInfo")?.val as VimApi_51.HostHardwareElementInfo[];
            CpuInfo = _objectContent.propSet.FirstOrDefault(x => x.name == "hardware.cpuInfo")?.val as VimApi_51.HostCpuInfo;
            MemoryStatusInfo = _objectContent.propSet.FirstOrDefault(x => x.name == "runtime.healthSystemRuntime.hardwareStatusInfo.memoryStatusInfo")?.val as VimApi_51.HostHardwareElementInfo[];
            PhysicalNics = _objectContent.propSet.FirstOrDefault(x => x.name == "config.network.pnic")?.val as VimApi_51.PhysicalNic[];
            PciDevices = _objectContent.propSet.FirstOrDefault(x => x.name == "hardware.pciDevice")?.val as VimApi_51.HostPciDevice[];

            // This path starts with "summary.runtime" while the other health paths start with
            // "runtime"; it is filled only if that exact path was retrieved.
            StorageInfo = _objectContent.propSet.FirstOrDefault(x => x.name == "summary.runtime.healthSystemRuntime.hardwareStatusInfo.storageStatusInfo")?.val as VimApi_51.HostStorageElementInfo[];
            OtherIdentifyingInfo = _objectContent.propSet.FirstOrDefault(x => x.name == "hardware.systemInfo.otherIdentifyingInfo")?.val as VimApi_51.HostSystemIdentificationInfo[];
            ConfigIssue = _objectContent.propSet.FirstOrDefault(x => x.name == "configIssue")?.val as VimApi_51.Event[];
            Datastores = _objectContent.propSet.FirstOrDefault(x => x.name == "datastore")?.val as VimApi_51.ManagedObjectReference[];
            Services = _objectContent.propSet.FirstOrDefault(x => x.name == "config.service")?.val as VimApi_51.HostServiceInfo;
            var size = _objectContent.propSet.FirstOrDefault(x => x.name == "hardware.memorySize")?.val?.ToString();
            // If the property is missing or unparsable, TryParse yields 0, so MemorySize is 0
            // rather than an error. The value is kept as raw text-parsed size with no unit
            // conversion.
            long.TryParse(size, out long result);
            MemorySize = result;
            // This reads the same "config.network.pnic" property as PhysicalNics, so both expose
            // the same data.
            HostPhysicalNic = _objectContent.propSet.FirstOrDefault(x => x.name == "config.network.pnic")?.val as VimApi_51.PhysicalNic[];
            HostDnsConfig = _objectContent.propSet.FirstOrDefault(x => x.name == "config.network.dnsConfig")?.val as VimApi_51.HostDnsConfig;
            HostAboutInfo = _objectContent.propSet.FirstOrDefault(x => x.name == "config.product")?.val as VimApi_51.AboutInfo;
            HostHardwareSummary = _objectContent.propSet.FirstOrDefault(x => x.name == "summary.hardware")?.val as VimApi_51.HostHardwareSummary;

        }

        /// <summary>
        /// Gets the host physical nic.
        /// </summary>
        /// <value>
        /// The host physical nic.
        /// </value>
        public VimApi_51.PhysicalNic[] HostPhysicalNic { get; }

        /// <summary>
        /// Gets the host DNS configuration.
        /// </summary>
        /// <value>
        /// The host DNS configuration.
        /// </value>
        public VimApi_51.HostDnsConfig HostDnsConfig { get; }

        /// <summary>
        /// Gets the host about information.
        /// </summary>
        /// <value>
        /// The host about information.
        /// </value>
        public VimApi_51.AboutInfo HostAboutInfo { get; }

        /// <summary>
        /// Gets the host hardware summary.
        /// </summary>
        /// <value>
        /// The host hardware summary.
        /// </value>
        public VimApi_51.HostHardwareSummary HostHardwareSummary { get; }

        /// <summary>
        /// Gets or sets the name of the parent cluster.
        /// </summary>
        /// <value>
        /// The name of the parent cluster.
        /// </value>
        public string ParentClusterName { get; set; }

        /// <summary>
        /// Gets the size of the memory.
        /// </summary>
        /// <value>
        /// The size of the memory.
        /// </value>
        public long MemorySize { get; }

        /// <summary>
        /// Gets the state of the power.
        /// </summary>
        /// <value>
        /// The state of the power.
        /// </value>
        public string PowerState { get; }

        /// <summary>
        /// Gets the state of the connection.
        /// </summary>
        /// <value>
        /// The state of the connection.
        /// </value>
        public string ConnectionState { get; }

        /// <summary>
        /// Gets the system health information.
        /// </summary>
        /// <value>
        /// The system health information.
        /// </value>
        public VimApi_51.HostSystemHealthInfo SystemHealthInfo { get; }

        /// <summary>
        /// Gets the numeric sensor information.
        /// </summary>
        /// <value>
        /// The numeric sensor information.
        /// </value>
        public IEnumerable<VimApi_51.HostNumericSensorInfo> NumericSensorInfo { get; }

        /// <summary>
        /// Gets the CPU status information.
        /// </summary>
        /// <value>
        /// The CPU status information.
        /// </value>
        public IEnumerable<VimApi_51.HostHardwareElementInfo> CpuStatusInfo { get; }

        /// <summary>
        /// Gets the CPU information.
        /// </summary>
        /// <value>
        /// The CPU information.
        /// </value>
        public VimApi_51.HostCpuInfo CpuInfo { get; }

        /// <summary>
        /// Gets the memory status information.
        /// </summary>
        /// <value>
        /// The memory status information.
        /// </value>
        public IEnumerable<VimApi_51.HostHardwareElementInfo> MemoryStatusInfo { get; }

        /// <summary>
        /// Gets the physical nics.
        /// </summary>
        /// <value>
        /// The physical nics.
        /// </value>
        public IEnumerable<VimApi_51.PhysicalNic> PhysicalNics { get; }

        /// <summary>
        /// Gets the PCI devices.
        /// </summary>
        /// <value>
        /// The PCI devices.
        /// </value>
        public IEnumerable<VimApi_51.HostPciDevice> PciDevices { get; }

        /// <summary>
        /// Gets the storage information.
        /// </summary>
        /// <value>
        /// The storage information.
        /// </value>
        public IEnumerable<VimApi_51.HostStorageElementInfo> StorageInfo { get; }

        /// <summary>
        /// Gets the other identifying information.
        /// </summary>
        /// <value>
        /// The other identifying information.
        /// </value>
        public IEnumerable<VimApi_51.HostSystemIdentificationInfo> OtherIdentifyingInfo { get; }

        /// <summary>
        /// Gets the configuration issues.
        /// </summary>
        /// <value>
        /// The configuration issues.
        /// </value>
        public IEnumerable<VimApi_51.Event> ConfigIssue { get; }

        /// <summary>
        /// Gets the state of the configuration.
        /// </summary>
        /// <value>
        /// The state of the configuration.
        /// </value>
        public string ConfigStatus { get; }

        /// <summary>
        /// Gets the datastores.
        /// </summary>
        /// <value>
        /// The datastores.
        /// </value>
        public IEnumerable<VimApi_51.ManagedObjectReference> Datastores { get; }

        /// <summary>
        /// Gets the services.
        /// </summary>
        /// <value>
        /// The services.
        /// </value>
        public VimApi_51.HostServiceInfo Services { get; }

        /// <summary>
        /// Gets or sets the parent folder host path.
        /// </summary>
        /// <value>
        /// The parent folder host path.
        /// </value>
        public string ParentFolderHostPath { get; set; } = string.Empty;
    }
}
