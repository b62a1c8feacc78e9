/*
 * Turns property collector results into nested dictionaries keyed by object id, for discovery and
 * monitoring. ToPropertyDictionary does the general conversion. It filters by type name, writes
 * five entries every object gets, and then switches on the type to add type-specific entries, with
 * AddHost and AddVirtualMachine branching on the monitoring flag. The hardware methods share
 * GetHardwareData, and the commitment method reads raw property values through Value, Number,
 * References and Percent. These helpers turn a missing property into null, zero or an empty
 * sequence. Every public method does its work synchronously and wraps the finished result in
 * Task.FromResult.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading.Tasks;
using VimApi_51;
using EvteTo.MP.RestBase.Client.Constants;
using EvteTo.MP.RestBase.Client.Model;
using EvteTo.MP.RestBase.Shared;

namespace EvteTo.MP.RestBase.Client.Extensions
{
    /// <summary>
    /// Turns property collector results into property dictionaries keyed by object id; the keys of
    /// each object's properties are the property paths of EvteToProperties, extended by the field
    /// read where a path holds a whole data object.
    /// </summary>
    public static class PropertyDictionaryExtensions
    {
        /// <summary>
        /// Discovery and monitoring go through the same routine; only the flag passed to
        /// ToPropertyDictionary differs, and it selects which extra entries hosts, virtual machines
        /// and datastores receive.
        /// </summary>
        public static Task<Dictionary<string, Dictionary<string, object>>> ToDiscoveryPropertyDictionaryAsync(this IEnumerable<ObjectContent> data, List<string> types, ILogger logger)
        {
            // Because the method is not async, an exception from the conversion is thrown from
            // this call itself rather than being stored in the returned task.
            return Task.FromResult(ToPropertyDictionary(data, types, logger, false));
        }

        public static Task<Dictionary<string, Dictionary<string, object>>> ToMonitoringPropertyDictionaryAsync(this IEnumerable<ObjectContent> data, List<string> types, ILogger logger)
        {
            return Task.FromResult(ToPropertyDictionary(data, types, logger, true));
        }

        /// <summary>
        /// The connection entry of a vCenter; the password is not part of it.
        /// </summary>
        public static Task<Dictionary<string, object>> ToDiscoveryPropertyDictionaryAsync(this VCenter vCenter)
        {
            // The url serves as both the object id and the display name. vCenter must not be null,
            // but a missing VCenterInfo leaves Version and Build null.
            return Task.FromResult(new Dictionary<string, object>
            {
                { "ObjectId", vCenter.Url },
                { "ObjectType", "Connection" },
                { EvteToProperties.NAME, vCenter.Url },
                { "UserName", vCenter.UserName },
                { "Version", vCenter.VCenterInfo?.version },
                { "Build", vCenter.VCenterInfo?.build }
            });
        }

        /// <summary>
        /// Per host, per hardware element (sensor type and name): the element and its readings.
        /// </summary>
        public static Task<Dictionary<string, Dictionary<string, Dictionary<string, object>>>> ToHardwareDiscoveryPropertyDictionary(this IEnumerable<ObjectContent> data, bool smallSet)
        {
            var result = new Dictionary<string, Dictionary<string, Dictionary<string, object>>>();
            // Grouping by "SensorType:Name" merges the health and current-reading entries of one
            // element into a single entry, whose Readings joins the reading types with commas. If
            // data holds the same host twice, the later host replaces the earlier one's entry.
            foreach (var host in data.Where(x => x.obj.type == "HostSystem").Select(x => new Host(x)))
                result[host.ObjectValue] = GetHardwareData(host, smallSet).GroupBy(h => h.SensorType + ":" + h.Name).ToDictionary(g => g.Key, g => new Dictionary<string, object>
                {
                    { "ObjectId", host.ObjectValue },
                    { EvteToProperties.NAME, host.DisplayName },
                    { "Name", g.First().Name },
                    { "SensorType", g.First().SensorType },
                    { "Readings", string.Join(",", g.Select(h => h.Type)) }
                });
            return Task.FromResult(result);
        }

        /// <summary>
        /// One entry per reading, keyed by host id, sensor type, element name and reading type.
        /// </summary>
        public static Task<Dictionary<string, Dictionary<string, object>>> ToHardwareMonitoringPropertyDictionaryAsync(this IEnumerable<ObjectContent> data, bool smallSet)
        {
            // Each reading gets its own entry. Two readings from one host with the same sensor
            // type, name and reading type share a key, so the later one wins.
            var result = new Dictionary<string, Dictionary<string, object>>();
            foreach (var host in data.Where(x => x.obj.type == "HostSystem").Select(x => new Host(x)))
                foreach (var reading in GetHardwareData(host, smallSet))
                    result[$"{host.ObjectValue}:{reading.SensorType}:{reading.Name}:{reading.Type}"] = new Dictionary<string, object>
                    {
                        { "ObjectId", host.ObjectValue },
                        { EvteToProperties.NAME, host.DisplayName },
                        { "Name", reading.Name },
                        { "SensorType", reading.SensorType },
                        { "Type", reading.Type.ToString() },
                        { "Value", reading.Value }
                    };
            return Task.FromResult(result);
        }

        /// <summary>
        /// Per cluster: CPU, memory and storage given to its virtual machines against what its hosts
        /// and datastores have, in percent.
        /// </summary>
        public static Task<Dictionary<string, Dictionary<string, object>>> ToCommitmentPropertyDictionaryAsync(this IEnumerable<ObjectContent> data)
        {
            var result = new Dictionary<string, Dictionary<string, object>>();
            // Grouping before ToDictionary keeps only the first object of a repeated id, where
            // calling ToDictionary directly would throw on the duplicate.
            var byId = data.GroupBy(x => x.obj.Value).ToDictionary(g => g.Key, g => g.First());
            foreach (var cluster in data.Where(x => x.obj.type == "ClusterComputeResource"))
            {
                // These are the ids of the hosts in the cluster's host property; a cluster without
                // that property gets an empty list and all its totals come out zero.
                var hosts = References(cluster, EvteToProperties.HOST).Select(x => x.Value).ToList();
                // A virtual machine belongs to the cluster when its runtime host id is one of the
                // cluster's hosts. A machine with no runtime host reference is left out.
                var vms = data.Where(x => x.obj.type == "VirtualMachine" && hosts.Contains((Value(x, EvteToProperties.RUNTIME_HOST) as ManagedObjectReference)?.Value)).ToList();
                // Datastores the cluster references but that are absent from data are dropped
                // instead of causing a lookup failure.
                var datastores = References(cluster, EvteToProperties.DATASTORE).Where(x => byId.ContainsKey(x.Value)).Select(x => byId[x.Value]).ToList();
                // Host ids missing from data add nothing. Number parses the property value's text,
                // so an unreadable or missing core count counts as 0.
                long cores = hosts.Where(byId.ContainsKey).Sum(h => Number(byId[h], "hardware.cpuInfo.numCpuCores"));
                // The summed bytes are converted to MB with integer division. For example, two
                // hosts of 68,719,476,736 bytes sum to 137,438,953,472, giving 131,072 MB; any
                // remainder is truncated.
                long memoryMB = hosts.Where(byId.ContainsKey).Sum(h => Number(byId[h], EvteToProperties.HOST_HARDWARE_MEMORYSIZE)) / 1024 / 1024;
                long vCpus = vms.Sum(x => Number(x, "config.hardware.numCPU"));
                long vmMemoryMB = vms.Sum(x => Number(x, "config.hardware.memoryMB"));
                long capacity = datastores.Sum(x => Number(x, "summary.capacity"));
                // Provisioned storage is used space plus uncommitted space. For example, capacity
                // 1000, free 400 and uncommitted 300 give 900, so StorageCommitment is
                // Percent(900, 1000) = 90. This figure can exceed capacity.
                long provisioned = datastores.Sum(x => Number(x, "summary.capacity") - Number(x, "summary.freeSpace") + Number(x, "summary.uncommitted"));
                result[cluster.obj.Value] = new Dictionary<string, object>
                {
                    { "ObjectId", cluster.obj.Value },
                    { EvteToProperties.NAME, new EvteToBaseObject(cluster).DisplayName },
                    { "CpuCores", cores },
                    { "VirtualCpus", vCpus },
                    { "CpuCommitment", Percent(vCpus, cores) },
                    { "MemoryMB", memoryMB },
                    { "VirtualMachineMemoryMB", vmMemoryMB },
                    { "MemoryCommitment", Percent(vmMemoryMB, memoryMB) },
                    { "StorageCapacity", capacity },
                    { "StorageProvisioned", provisioned },
                    { "StorageCommitment", Percent(provisioned, capacity) }
                };
            }
            return Task.FromResult(result);
        }

        /// <summary>
        /// Per virtual machine: its guest disks when objectType is "Disk" (only diskPath when one is
        /// given), else the guest itself.
        /// </summary>
        public static Task<Dictionary<string, Dictionary<string, Dictionary<string, object>>>> ToGuestInformationPropertyDictionaryAsync(this IEnumerable<VirtualMachine> virtualMachines, string objectType, string diskPath)
        {
            // The outer key is the virtual machine id; the inner keys are disk paths, or the
            // machine id itself when objectType is not "Disk".
            var result = new Dictionary<string, Dictionary<string, Dictionary<string, object>>>();
            foreach (var vm in virtualMachines)
            {
                var entries = new Dictionary<string, Dictionary<string, object>>();
                if (objectType == "Disk")
                {
                    // GuestDisks is preferred, then the guest info's disk list, then nothing. A
                    // null diskPath keeps every disk, and a repeated disk path overwrites the
                    // earlier entry.
                    foreach (var disk in (vm.GuestDisks ?? vm.GuestInfo?.disk ?? new GuestDiskInfo[0]).Where(d => diskPath == null || d.diskPath == diskPath))
                        entries[disk.diskPath] = new Dictionary<string, object>
                        {
                            { "ObjectId", vm.ObjectValue },
                            { "DiskPath", disk.diskPath },
                            { "CapacityGB", Math.Round(disk.capacity / 1024.0 / 1024 / 1024, 2) },
                            { "FreeSpaceGB", Math.Round(disk.freeSpace / 1024.0 / 1024 / 1024, 2) },
                            { "PercentFreeSpace", Percent(disk.freeSpace, disk.capacity) }
                        };
                }
                else
                    entries[vm.ObjectValue] = new Dictionary<string, object>
                    {
                        { "ObjectId", vm.ObjectValue },
                        { EvteToProperties.GUEST + ".hostName", vm.GuestInfo?.hostName },
                        { EvteToProperties.GUEST + ".ipAddress", vm.GuestInfo?.ipAddress },
                        { EvteToProperties.GUEST + ".guestState", vm.GuestInfo?.guestState },
                        { EvteToProperties.GUEST + ".toolsRunningStatus", vm.GuestInfo?.toolsRunningStatus }
                    };
                // A machine with no matching disks still gets an entry, holding an empty
                // dictionary.
                result[vm.ObjectValue] = entries;
            }
            return Task.FromResult(result);
        }

        private static Dictionary<string, Dictionary<string, object>> ToPropertyDictionary(IEnumerable<ObjectContent> data, List<string> types, ILogger logger, bool monitoring)
        {
            var result = new Dictionary<string, Dictionary<string, object>>();
            // types is matched exactly and case-sensitively against each object's type and must
            // not be null; objects of other types are skipped.
            foreach (var item in data.Where(x => types.Contains(x.obj.type)))
            {
                var baseObject = new EvteToBaseObject(item);
                var properties = new Dictionary<string, object>
                {
                    { "ObjectId", baseObject.ObjectValue },
                    { "ObjectType", baseObject.ObjectType },
                    { EvteToProperties.NAME, baseObject.DisplayName },
                    { EvteToProperties.PARENT, baseObject.Parent?.Value },
                    { EvteToProperties.OVERALL_STATUS, baseObject.OverallStatus }
                };
                // Any type not listed here, or differing in case, keeps only the five common
                // entries.
                switch (item.obj.type)
                {
                    case "HostSystem":
                        AddHost(properties, new Host(item), monitoring);
                        break;
                    case "VirtualMachine":
                        AddVirtualMachine(properties, new VirtualMachine(item), monitoring);
                        break;
                    case "Datastore":
                        var datastore = new Datastore(item);
                        properties["CapacityGB"] = datastore.CalculatedCapacity;
                        properties["FreeSpaceGB"] = datastore.CalculatedFreeSpace;
                        properties["PercentFreeSpace"] = datastore.PercentFreeSpace;
                        properties[EvteToProperties.SUMMARY + ".accessible"] = datastore.DataSummary?.accessible;
                        // Monitoring records how many host mounts report accessible true; when the
                        // mount list is null the entry is null, not 0.
                        if (monitoring)
                            properties[EvteToProperties.HOST] = datastore.DatastoreHostMounts?.Count(x => x.mountInfo?.accessible == true);
                        else
                            properties[EvteToProperties.SUMMARY + ".type"] = datastore.DataSummary?.type;
                        break;
                    case "Network":
                        properties[EvteToProperties.SUMMARY + ".accessible"] = new Network(item).NetworkSummary?.accessible;
                        break;
                    case "EvtetoDistributedVirtualSwitch":
                        var dvs = new EvteToDistributedVirtualSwitch(item);
                        properties[EvteToProperties.CONFIG_STATUS] = dvs.ConfigStatus;
                        properties[EvteToProperties.SUMMARY + ".uuid"] = dvs.DVSSummary?.uuid;
                        properties[EvteToProperties.SUMMARY + ".numPorts"] = dvs.DVSSummary?.numPorts;
                        break;
                    case "ClusterComputeResource":
                    case "ComputeResource":
                        // Only the number of referenced hosts is recorded, not their ids; a
                        // missing property gives 0.
                        properties[EvteToProperties.HOST] = References(item, EvteToProperties.HOST).Count();
                        break;
                    case "ResourcePool":
                        properties[EvteToProperties.VM] = References(item, EvteToProperties.VM).Count();
                        break;
                    case "Datacenter":
                        properties[EvteToProperties.DATASTORE] = References(item, EvteToProperties.DATASTORE).Count();
                        break;
                }
                // A repeated object id replaces the earlier properties with the later ones.
                result[baseObject.ObjectValue] = properties;
            }
            // The count logged is of distinct ids, which can be lower than the number of matching
            // objects when ids repeat.
            logger.TraceEvent(TraceEventType.Verbose, 1003, $"{result.Count} objects of {types.Count} types converted.");
            return result;
        }

        private static void AddHost(Dictionary<string, object> properties, Host host, bool monitoring)
        {
            // The config status is written in both modes; everything after the branch is written
            // only for discovery.
            properties[EvteToProperties.CONFIG_STATUS] = host.ConfigStatus;
            if (monitoring)
            {
                properties[EvteToProperties.RUNTIME_POWERSTATE] = host.PowerState;
                properties[EvteToProperties.HOST_RUNTIME_CONNECTION_STATE] = host.ConnectionState;
                // A null issue or datastore list is recorded as 0 so the entry always holds a
                // number.
                properties[EvteToProperties.CONFIG_ISSUE] = host.ConfigIssue?.Count() ?? 0;
                properties[EvteToProperties.DATASTORE] = host.Datastores?.Count() ?? 0;
                // Only running services are listed, as keys joined by commas; a host with none, or
                // without service info, gets an empty string.
                properties[EvteToProperties.CONFIG_SERVICE] = string.Join(",", host.Services?.service?.Where(x => x.running).Select(x => x.key) ?? new string[0]);
                return;
            }
            properties[EvteToProperties.HOST_HARDWARE_MEMORYSIZE] = host.MemorySize;
            properties[EvteToProperties.HOST_HARDWARE_CPUINFO + ".numCpuPackages"] = host.CpuInfo?.numCpuPackages;
            properties[EvteToProperties.HOST_HARDWARE_CPUINFO + ".numCpuCores"] = host.CpuInfo?.numCpuCores;
            properties[EvteToProperties.CONFIG_PRODUCT + ".version"] = host.HostAboutInfo?.version;
            properties[EvteToProperties.CONFIG_PRODUCT + ".build"] = host.HostAboutInfo?.build;
            properties[EvteToProperties.CONFIG_NETWORK_DNSCONFIG + ".hostName"] = host.HostDnsConfig?.hostName;
            properties[EvteToProperties.CONFIG_NETWORK_DNSCONFIG + ".domainName"] = host.HostDnsConfig?.domainName;
            properties[EvteToProperties.HOST_SUMMARY_HARDWARE + ".vendor"] = host.HostHardwareSummary?.vendor;
            properties[EvteToProperties.HOST_SUMMARY_HARDWARE + ".model"] = host.HostHardwareSummary?.model;
            // Each identifier becomes "typeKey=value" and the identifiers are joined with ";", so
            // two identifiers give "k1=v1;k2=v2". A missing identifier type leaves only "=value".
            properties[EvteToProperties.HOST_HARDWARE_SYSTEMINFO_OTHERIDENTIFYINGINFO] = string.Join(";", host.OtherIdentifyingInfo?.Select(x => x.identifierType?.key + "=" + x.identifierValue) ?? new string[0]);
            properties[EvteToProperties.CONFIG_NETWORK_PNIC] = string.Join(",", host.HostPhysicalNic?.Select(x => x.device) ?? new string[0]);
        }

        private static void AddVirtualMachine(Dictionary<string, object> properties, VirtualMachine vm, bool monitoring)
        {
            // The runtime host id, snapshot count and tools status are written in both modes
            // before the branch.
            properties[EvteToProperties.RUNTIME_HOST] = vm.Host?.Value;
            properties[EvteToProperties.SNAPSHOT] = vm.RunningSnapshotCount;
            properties[EvteToProperties.GUEST + ".toolsRunningStatus"] = vm.GuestInfo?.toolsRunningStatus;
            if (monitoring)
            {
                // The power state is stored as text, or null when the machine reports none.
                properties[EvteToProperties.RUNTIME_POWERSTATE] = vm.PowerState?.ToString();
                properties[EvteToProperties.GUEST + ".guestState"] = vm.GuestInfo?.guestState;
                return;
            }
            properties[EvteToProperties.VM_SUMMARY_CONFIG + ".guestFullName"] = vm.ConfigSummary?.guestFullName;
            properties[EvteToProperties.VM_SUMMARY_CONFIG + ".numCpu"] = vm.ConfigSummary?.numCpu;
            properties[EvteToProperties.VM_SUMMARY_CONFIG + ".memorySizeMB"] = vm.ConfigSummary?.memorySizeMB;
            properties[EvteToProperties.CONFIG + ".uuid"] = vm.ConfigInfo?.uuid;
            properties[EvteToProperties.CONFIG + ".version"] = vm.ConfigInfo?.version;
            properties[EvteToProperties.RESOURCECONFIG_CPU_ALLOCATION_RESERVATION] = vm.ResourceConfig?.cpuAllocation?.reservation;
            properties[EvteToProperties.RESOURCECONFIG_CPU_ALLOCATION_LIMIT] = vm.ResourceConfig?.cpuAllocation?.limit;
            properties[EvteToProperties.RESOURCECONFIG_CPU_ALLOCATION_SHARES] = vm.ResourceConfig?.cpuAllocation?.shares?.shares;
            properties[EvteToProperties.RESOURCECONFIG_MEMORY_ALLOCATION_RESERVATION] = vm.ResourceConfig?.memoryAllocation?.reservation;
            properties[EvteToProperties.RESOURCECONFIG_MEMORY_ALLOCATION_LIMIT] = vm.ResourceConfig?.memoryAllocation?.limit;
            properties[EvteToProperties.RESOURCECONFIG_MEMORY_ALLOCATION_SHARES] = vm.ResourceConfig?.memoryAllocation?.shares?.shares;
            properties[EvteToProperties.GUEST + ".hostName"] = vm.GuestInfo?.hostName;
            properties[EvteToProperties.GUEST + ".ipAddress"] = vm.GuestInfo?.ipAddress;
            // CustomFields must not be null here, unlike the other members read in this method.
            // Each field contributes "nameField=valueField", joined with ";", so a field with no
            // value adds "name=".
            properties[EvteToProperties.CUSTOM_VALUE] = string.Join(";", vm.CustomFields.Select(x => x.nameField + "=" + x.valueField));
            properties[EvteToProperties.TAG] = string.Join(",", vm.Tags?.Select(x => x.key) ?? new string[0]);
        }

        /// <summary>
        /// Health states of the sensors, CPUs, memory, storage and network adapters of a host; the
        /// full set (smallSet false) adds the current readings of the sensors and the link speeds.
        /// </summary>
        private static IEnumerable<HardwareData> GetHardwareData(Host host, bool smallSet)
        {
            // Readings are added in a fixed order: sensors, then processors, memory, storage and
            // network adapters.
            var result = new List<HardwareData>();
            foreach (var sensor in host.NumericSensorInfo ?? new HostNumericSensorInfo[0])
            {
                result.Add(new HardwareData { Name = sensor.name, SensorType = sensor.sensorType, Type = HardwareTypeReading.HealthState, Value = sensor.healthState?.key });
                if (!smallSet)
                    result.Add(new HardwareData { Name = sensor.name, SensorType = sensor.sensorType, Type = HardwareTypeReading.CurrentReading, Value = sensor.currentReading * Math.Pow(10, sensor.unitModifier) });
            }
            foreach (var element in host.CpuStatusInfo ?? new HostHardwareElementInfo[0])
                result.Add(new HardwareData { Name = element.name, SensorType = "Processor", Type = HardwareTypeReading.HealthState, Value = element.status?.key });
            foreach (var element in host.MemoryStatusInfo ?? new HostHardwareElementInfo[0])
                result.Add(new HardwareData { Name = element.name, SensorType = "Memory", Type = HardwareTypeReading.HealthState, Value = element.status?.key });
            foreach (var element in host.StorageInfo ?? new HostStorageElementInfo[0])
                result.Add(new HardwareData { Name = element.name, SensorType = "Storage", Type = HardwareTypeReading.HealthState, Value = element.status?.key });
            foreach (var nic in host.PhysicalNics ?? new PhysicalNic[0])
            {
                // A network adapter without a link has no link speed.
                result.Add(new HardwareData { Name = nic.device, SensorType = "Network", Type = HardwareTypeReading.HealthState, Value = nic.linkSpeed == null ? "red" : "green" });
                if (!smallSet)
                    result.Add(new HardwareData { Name = nic.device, SensorType = "Network", Type = HardwareTypeReading.CurrentReading, Value = nic.linkSpeed?.speedMb ?? 0 });
            }
            return result;
        }

        private static object Value(ObjectContent item, string property)
        {
            // This returns the first property whose name matches exactly, or null when propSet is
            // missing or no name matches.
            return item.propSet?.FirstOrDefault(x => x.name == property)?.val;
        }

        private static long Number(ObjectContent item, string property)
        {
            // A failed parse leaves result at 0, so a missing value, a non-numeric value or text
            // such as "True" all count as 0. A boxed 16 parses to 16.
            long.TryParse(Value(item, property)?.ToString(), out long result);
            return result;
        }

        private static IEnumerable<ManagedObjectReference> References(ObjectContent item, string property)
        {
            // Only a value whose runtime type is a ManagedObjectReference array is used; any other
            // value, or none, gives an empty sequence.
            return Value(item, property) as ManagedObjectReference[] ?? new ManagedObjectReference[0];
        }

        private static double Percent(long part, long whole)
        {
            // A zero whole returns 0 instead of infinity or NaN. Otherwise the ratio is rounded to
            // two places, so 48 virtual CPUs on 16 cores gives 300.
            return whole == 0 ? 0 : Math.Round(100.0 * part / whole, 2);
        }
    }
}
