/*
 * Builds the model wrappers from single objects of the complete snapshot, or from hand-made
 * ObjectContent, and checks what they derive. Datastore figures are traced in gigabytes and
 * percent. Virtual machine snapshot counts follow only the path from the root to the current
 * snapshot. Custom field definitions are paired with their values, and switch, network, alarm and
 * vCenter wrappers expose their properties.
 */
using System.Linq;
using VimApi_51;
using EvteTo.MP.RestBase.Client.Model;
using Xunit;
using static EvteTo.Tests.Client.Recorded;

namespace EvteTo.Tests.Client
{
    public class ModelTests
    {
        /// <summary>
        /// A reference typed as a snapshot, so hand-built trees can name their current snapshot.
        /// </summary>
        private static ManagedObjectReference Snap(string id) => new ManagedObjectReference { type = "VirtualMachineSnapshot", Value = id };

        /// <summary>
        /// Wraps the given properties in the object vm-9, so a machine can be modelled without any
        /// recording.
        /// </summary>
        private static ObjectContent Content(params DynamicProperty[] properties) =>
            new ObjectContent { obj = new ManagedObjectReference { type = "VirtualMachine", Value = "vm-9" }, propSet = properties };

        [Fact]
        public void Datastore_gives_its_space_figures_in_gigabytes_and_percent()
        {
            // datastore-1 has 500 GB capacity and 200 GB free, so 300 GB is used: 300 / 500 = 60
            // percent used and 40 percent free.
            var datastore = new Datastore(Object("datastore-1"));
            Assert.Equal(500, datastore.CalculatedTotalSpace);
            Assert.Equal(500, datastore.CalculatedCapacity);
            Assert.Equal(200, datastore.CalculatedFreeSpace);
            Assert.Equal(300, datastore.UsedSpace);
            Assert.Equal(60, datastore.PercentUsedSpace);
            Assert.Equal(40, datastore.PercentFreeSpace);
            Assert.Equal("host-1", datastore.DatastoreHostMounts.Single().key.Value);
            // network-1 has no datastore properties, and its percentage is double.MinValue, not
            // zero.
            Assert.Equal(double.MinValue, new Datastore(Object("network-1")).PercentUsedSpace);
        }

        [Fact]
        public void Virtual_machine_counts_snapshots_to_the_current_one_and_pairs_custom_fields()
        {
            var vm = new VirtualMachine(Object("vm-1"));
            // vm-1's recording has two snapshots on the way to its current one.
            Assert.Equal(2, vm.RunningSnapshotCount);
            Assert.Equal(new[] { "Owner=operations", "Backup=" }, vm.CustomFields.Select(x => x.nameField + "=" + x.valueField));
            Assert.Equal(VirtualMachinePowerState.poweredOn, vm.PowerState);
            Assert.Equal("production", vm.Tags.Single().key);
            Assert.Equal(2048, vm.ResourceConfig.memoryAllocation.reservation);
            Assert.Equal(2, vm.GuestDisks.Count());

            var off = new VirtualMachine(Object("vm-2"));
            Assert.Equal(0, off.RunningSnapshotCount);
            Assert.Empty(off.CustomFields);
            Assert.Equal(VirtualMachinePowerState.poweredOff, off.PowerState);

            // Current snapshot at the root: one; definitions without values: listed without one.
            var atRoot = new VirtualMachine(Content(
                new DynamicProperty { name = "snapshot", val = new VirtualMachineSnapshotInfo { currentSnapshot = Snap("s1"), rootSnapshotList = new[] { new VirtualMachineSnapshotTree { snapshot = Snap("s1"), childSnapshotList = new[] { new VirtualMachineSnapshotTree { snapshot = Snap("s2") } } } } } },
                new DynamicProperty { name = "availableField", val = new[] { new CustomFieldDef { key = 1, name = "Owner" } } },
                new DynamicProperty { name = "runtime.powerState", val = "unknown" }));
            // With the current snapshot at the root, the count is one, and its child s2 below it
            // is not counted.
            Assert.Equal(1, atRoot.RunningSnapshotCount);
            Assert.Equal(new[] { "Owner=" }, atRoot.CustomFields.Select(x => x.nameField + "=" + x.valueField));
            // A power state string that names no enum member gives null.
            Assert.Null(atRoot.PowerState);

            // s1 -> (s2 -> s3, s4 -> s5): only the snapshots on the way to the current one count.
            VirtualMachineSnapshotTree Tree(string id, params VirtualMachineSnapshotTree[] children) => new VirtualMachineSnapshotTree { snapshot = Snap(id), childSnapshotList = children };
            // For s3 the path is s1, s2, s3 and for s5 it is s1, s4, s5, so each gives 3; the
            // other branch is never added.
            var branches = new[] { Tree("s1", Tree("s2", Tree("s3")), Tree("s4", Tree("s5"))) };
            foreach (var current in new[] { "s3", "s5" })
                Assert.Equal(3, new VirtualMachine(Content(new DynamicProperty { name = "snapshot", val = new VirtualMachineSnapshotInfo { currentSnapshot = Snap(current), rootSnapshotList = branches } })).RunningSnapshotCount);
        }

        [Fact]
        public void Switch_network_alarm_and_vcenter_wrap_their_objects()
        {
            var dvs = new EvteToDistributedVirtualSwitch(Object("dvs-1"));
            Assert.Equal("green", dvs.ConfigStatus);
            Assert.Equal(128, dvs.DVSSummary.numPorts);
            Assert.Equal("group-n1", dvs.Parent.Value);
            Assert.True(new Network(Object("network-1")).NetworkSummary.accessible);

            // ObjectValue comes from the reference Value of the content, here alarm-7.
            var alarm = new Alarm(new ObjectContent { obj = new ManagedObjectReference { type = "Alarm", Value = "alarm-7" }, propSet = new[] { new DynamicProperty { name = "info", val = new AlarmInfo { name = "Host health" } } } });
            Assert.Equal("Host health", alarm.AlarmInfo.name);
            Assert.Equal("alarm-7", alarm.ObjectValue);

            // Arguments come as flag/value pairs: -u gives Url, -n gives UserName, and -p gives
            // the password.
            var vCenter = new VCenter(new[] { "-u", "vc01", "-n", "admin", "-p", "pw" }, new[] { Object("datacenter-1") });
            Assert.Equal("vc01", vCenter.Url);
            Assert.Equal("admin", vCenter.UserName);
            Assert.Equal("DC1", vCenter.Datacenters.Single().DisplayName);
            // Without datacenter objects the list is null, not empty.
            Assert.Null(new VCenter(new[] { "-u", "vc01", "-n", "admin", "-p", "pw" }).Datacenters);
        }
    }
}
