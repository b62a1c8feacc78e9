namespace VimApi_51 {
    using System.Xml.Serialization;

    /// <summary>One property of an object: its path name and its value.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class DynamicProperty {

        public string name;

        public object val;
    }

    /// <summary>An object and the properties retrieved for it.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class ObjectContent {

        public ManagedObjectReference obj;

        [System.Xml.Serialization.XmlElementAttribute("propSet")]
        public DynamicProperty[] propSet;
    }

    /// <summary>The properties to retrieve for one object type.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class PropertySpec {

        public string type;

        public bool all;

        [System.Xml.Serialization.XmlElementAttribute("pathSet")]
        public string[] pathSet;
    }

    /// <summary>The properties and objects a property filter selects.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class PropertyFilterSpec {

        [System.Xml.Serialization.XmlElementAttribute("propSet")]
        public PropertySpec[] propSet;

        [System.Xml.Serialization.XmlElementAttribute("objectSet")]
        public ObjectSpec[] objectSet;
    }

    /// <summary>The object a filter starts at and how to walk from it.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class ObjectSpec {

        public ManagedObjectReference obj;

        public bool skip;

        [System.Xml.Serialization.XmlElementAttribute("selectSet")]
        public SelectionSpec[] selectSet;
    }

    /// <summary>A traversal step, named or referenced by name.</summary>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(TraversalSpec))]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class SelectionSpec {

        public string name;
    }

    /// <summary>A traversal step from objects of a type through one property.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class TraversalSpec : SelectionSpec {

        public string type;

        public string path;

        public bool skip;

        [System.Xml.Serialization.XmlIgnoreAttribute()]
        public bool skipSpecified;

        [System.Xml.Serialization.XmlElementAttribute("selectSet")]
        public SelectionSpec[] selectSet;
    }

    /// <summary>A performance counter the server provides.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class PerfCounterInfo {

        public int key;
    }

    /// <summary>Performance values of one entity.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class PerfEntityMetricBase {

        public ManagedObjectReference entity;
    }

    /// <summary>An event the server logged.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class Event {
    }

    /// <summary>The state of an alarm on an entity.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class AlarmState {

        public ManagedObjectReference entity;

        public ManagedEntityStatus overallStatus;
    }

    /// <summary>The definition of an alarm.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class AlarmInfo {

        public string name;
    }

    /// <summary>Summary of a network.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class NetworkSummary {

        public bool accessible;
    }

    /// <summary>Summary of a distributed virtual switch.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class DVSSummary {

        public string uuid;

        public int numPorts;
    }

    /// <summary>Configuration of a distributed virtual switch.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class DVSConfigInfo {
    }

    /// <summary>The description of an element.</summary>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(ElementDescription))]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class Description {
    }

    /// <summary>The description of a keyed element, such as a health state (its key: green, yellow, red).</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class ElementDescription : Description {

        public string key;
    }

    /// <summary>The health sensors of a host.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class HostSystemHealthInfo {

        [System.Xml.Serialization.XmlElementAttribute("numericSensorInfo")]
        public HostNumericSensorInfo[] numericSensorInfo;
    }

    /// <summary>One numeric sensor of a host.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class HostNumericSensorInfo {

        public string name;

        public ElementDescription healthState;

        public long currentReading;

        public int unitModifier;

        public string sensorType;
    }

    /// <summary>The status of a hardware element.</summary>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(HostStorageElementInfo))]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class HostHardwareElementInfo {

        public string name;

        public ElementDescription status;
    }

    /// <summary>The status of a storage element.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class HostStorageElementInfo : HostHardwareElementInfo {
    }

    /// <summary>The CPUs of a host.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class HostCpuInfo {

        public short numCpuPackages;

        public short numCpuCores;
    }

    /// <summary>A physical network adapter.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class PhysicalNic {

        public string device;

        public PhysicalNicLinkInfo linkSpeed;
    }

    /// <summary>The link speed of a network adapter.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class PhysicalNicLinkInfo {

        public int speedMb;
    }

    /// <summary>A PCI device of a host.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class HostPciDevice {
    }

    /// <summary>An identifier of a host system.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class HostSystemIdentificationInfo {

        public string identifierValue;

        public ElementDescription identifierType;
    }

    /// <summary>The services of a host.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class HostServiceInfo {

        [System.Xml.Serialization.XmlElementAttribute("service")]
        public HostService[] service;
    }

    /// <summary>One service of a host.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class HostService {

        public string key;

        public bool running;
    }

    /// <summary>The DNS settings of a host.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class HostDnsConfig {

        public string hostName;

        public string domainName;
    }

    /// <summary>Summary of a host's hardware.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class HostHardwareSummary {

        public string vendor;

        public string model;
    }

    /// <summary>Summary of a datastore.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class DatastoreSummary {

        public long capacity;

        public long freeSpace;

        public long uncommitted;

        public bool accessible;

        public string type;
    }

    /// <summary>A host that mounts a datastore.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class DatastoreHostMount {

        public ManagedObjectReference key;

        public HostMountInfo mountInfo;
    }

    /// <summary>How a host mounts a datastore.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class HostMountInfo {

        public bool accessible;
    }

    /// <summary>The snapshots of a virtual machine.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class VirtualMachineSnapshotInfo {

        public ManagedObjectReference currentSnapshot;

        [System.Xml.Serialization.XmlElementAttribute("rootSnapshotList")]
        public VirtualMachineSnapshotTree[] rootSnapshotList;
    }

    /// <summary>One snapshot and its children.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class VirtualMachineSnapshotTree {

        public ManagedObjectReference snapshot;

        [System.Xml.Serialization.XmlElementAttribute("childSnapshotList")]
        public VirtualMachineSnapshotTree[] childSnapshotList;
    }

    /// <summary>What the guest tools report.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class GuestInfo {

        public string toolsRunningStatus;

        public string hostName;

        public string ipAddress;

        [System.Xml.Serialization.XmlElementAttribute("disk")]
        public GuestDiskInfo[] disk;

        public string guestState;
    }

    /// <summary>A disk of the guest operating system.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class GuestDiskInfo {

        public string diskPath;

        public long capacity;

        public long freeSpace;
    }

    /// <summary>The configuration of a virtual machine.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class VirtualMachineConfigInfo {

        public string uuid;

        public string version;
    }

    /// <summary>Summary of a virtual machine's configuration.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class VirtualMachineConfigSummary {

        public int memorySizeMB;

        public int numCpu;

        public string guestFullName;
    }

    /// <summary>What a virtual machine supports.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class VirtualMachineCapability {
    }

    /// <summary>The storage a virtual machine uses on a datastore.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class VirtualMachineUsageOnDatastore {
    }

    /// <summary>Resource allocation of an entity.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class ResourceConfigSpec {

        public ResourceAllocationInfo cpuAllocation;

        public ResourceAllocationInfo memoryAllocation;
    }

    /// <summary>Reservation, limit and shares of one resource.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class ResourceAllocationInfo {

        public long reservation;

        public long limit;

        public SharesInfo shares;
    }

    /// <summary>The shares of a resource.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class SharesInfo {

        public int shares;
    }

    /// <summary>The runtime state of a virtual machine.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class VirtualMachineRuntimeInfo {
    }

    /// <summary>Summary of a virtual machine.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class VirtualMachineSummary {
    }

    /// <summary>The definition of a custom field.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class CustomFieldDef {

        public int key;

        public string name;
    }

    /// <summary>The value of a custom field.</summary>
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(CustomFieldStringValue))]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class CustomFieldValue {

        public int key;
    }

    /// <summary>The text value of a custom field.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class CustomFieldStringValue : CustomFieldValue {

        public string value;
    }

    /// <summary>A tag of an entity.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class Tag {

        public string key;
    }

    /// <summary>The power state of a virtual machine.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public enum VirtualMachinePowerState {

        poweredOff,

        poweredOn,

        suspended
    }

    /// <summary>The overall status of an entity.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public enum ManagedEntityStatus {

        gray,

        green,

        yellow,

        red
    }
}
