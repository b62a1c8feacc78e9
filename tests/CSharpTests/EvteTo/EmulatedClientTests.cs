/*
 * Checks the emulated client against the recordings shipped for the host "emulated-vcenter", using
 * the helpers of Recorded. Each call builds its client with a logger source suffix such as "
 * Alarms", " Events" or " Complete", as that call needs; the client without a suffix serves
 * metrics, inventory, hardware and discovery. A missing suffix file surfaces as
 * FileNotFoundException. The full-set client is then checked against the complete snapshot,
 * including the filtering and reading differences between its small and full hardware sets.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using VimApi_51;
using EvteTo.MP.RestBase.Client;
using EvteTo.MP.RestBase.Model.Inventory;
using Xunit;
using static EvteTo.Tests.Client.Recorded;

namespace EvteTo.Tests.Client
{
    public class EmulatedClientTests
    {
        [Fact]
        public async Task Emulated_client_answers_every_call_from_the_host_recordings()
        {
            // Shared by every call below that gives no suffix of its own.
            var client = Emulated();
            Assert.Equal(ManagedEntityStatus.red, (await Emulated(" Alarms").GetAlarmStatesAsync(null)).Single().AlarmState.overallStatus);
            Assert.Equal("host-1", (await Emulated(" Alarms").GetTriggeredAlarmStatesAsync(null)).Single().AlarmState.entity.Value);
            Assert.Equal(2, (await Emulated(" Events").GetEventsAsync(DateTime.MinValue, DateTime.MaxValue)).Count());
            Assert.Equal(true, (await Emulated(" ConnectionTest").TestConnectionAsync())["Connected"]);
            Assert.Equal(24, (await Emulated(" Query").GetMappedCounters())["mem.usage.average"].key);
            Assert.Equal("host-1", (await client.GetPerformanceMetricsAsync("HostSystem", new[] { "cpu.usage.average", "mem.usage.average" }, "csv")).Single().entity.Value);

            // Each Single also asserts exactly one datacenter, one cluster and one host, in that
            // nesting, before the cast to the host instance.
            var host = (EvteToHostInstance)(await client.GetCompleteInventoryAsync()).Single().Children.Single().Children.Single();
            // The path joins the names of datacenter, cluster and host under a leading slash.
            Assert.Equal("/DC1/Cluster1/esx01.emulated.local", host.Path);
            Assert.Equal(2, host.SocketCount);
            Assert.Equal(new[] { "app01", "db01" }, host.Children.Select(x => x.Name));
            var hostInventory = await client.GetHostInventoryAsync();
            // The host inventory is rooted at the connection, whose ObjectId is the host name
            // rather than a vCenter id.
            Assert.Equal(Host, hostInventory.ObjectId);
            Assert.Equal(2, hostInventory.Children.Single().Children.Count);

            // Keyed by datastore id, then field name. 300 GB used is the 500 GB capacity less 200
            // GB free, as ModelTests traces.
            Assert.Equal(300.0, (await Emulated(" Datastore").GetDataStoreInfoAsync(Xml))["datastore-1"]["UsedSpaceGB"]);
            Assert.Contains("temperature:Inlet Temp", (await client.GetHardwareDiscoveryAsync(true))["host-1"].Keys);
            // Monitoring keys put the host id in front of the sensor key and the reading name
            // after it, all joined with colons.
            Assert.Equal("yellow", (await client.GetHardwareMonitoringAsync(true))["host-1:temperature:Inlet Temp:HealthState"]["Value"]);

            // The Connection entry comes from the session; the machine without a parent is left out.
            var discovery = await client.GetObjectDiscoveryData(null, Xml);
            Assert.Equal("Connection", discovery[Host]["ObjectType"]);
            // Assert.Equal compares order too, which follows the type order of Xml, with the
            // connection entry last.
            Assert.Equal(new[] { "datacenter-1", "domain-c1", "host-1", "vm-1", "vm-2", "datastore-1", Host }, discovery.Keys);
            // Custom values are joined as name=value pairs with ';', and an empty value keeps its
            // "Backup=" pair.
            Assert.Equal("Owner=operations;Backup=", discovery["vm-1"]["customValue"]);
            var monitoring = await client.GetObjectMonitoringData(null, Xml);
            Assert.Equal("poweredOff", monitoring["vm-2"]["runtime.powerState"]);
            // Xml asks for Connection, yet monitoring data has no entry for it.
            Assert.False(monitoring.ContainsKey(Host));

            // 12 virtual CPUs on 16 cores; 350 of 500 GB provisioned.
            var commitment = (await Emulated(" Complete").GetCommitmentAsync())["domain-c1"];
            // 12 / 16 = 75 percent CPU; 350 / 500 = 70 percent storage.
            Assert.Equal(75.0, commitment["CpuCommitment"]);
            Assert.Equal(70.0, commitment["StorageCommitment"]);

            // Only powered-on machines: db01 is off.
            var guests = await Emulated(" Guest").GetGuestInformationAsync("Disk");
            Assert.Equal(new[] { "vm-1" }, guests.Keys);
            // The inner key is the guest drive, and its fields hold that drive's figures.
            Assert.Equal(75.0, guests["vm-1"]["D:\\"]["PercentFreeSpace"]);
        }

        [Fact]
        public async Task A_missing_recording_reaches_the_caller()
        {
            var client = Emulated(" Missing");
            // The exception is passed through to the caller on both paths and is not turned into
            // an empty result.
            await Assert.ThrowsAsync<FileNotFoundException>(() => client.GetAlarmStatesAsync(null));
            await Assert.ThrowsAsync<FileNotFoundException>(() => client.GetObjectDiscoveryData(null, Xml));
        }

        [Fact]
        public async Task Full_set_client_answers_every_call_from_the_complete_snapshot()
        {
            // The Alarms logger serves most calls; events need the Events logger, built on the
            // next lines.
            IEvteToClient client = new EmulatedEvteToClientFullSet(Logger(" Alarms"), Session);
            Assert.Single(await client.GetAlarmStatesAsync(null));
            Assert.Single(await client.GetTriggeredAlarmStatesAsync(null));
            Assert.Equal(2, (await new EmulatedEvteToClientFullSet(Logger(" Events"), Session).GetEventsAsync(DateTime.MinValue, DateTime.MaxValue)).Count());
            Assert.Equal(true, (await client.TestConnectionAsync())["Connected"]);
            Assert.Equal(2, (await client.GetMappedCounters())["cpu.usage.average"].key);
            // Null type, counter and format arguments still yield both metric entries of the
            // snapshot.
            Assert.Equal(2, (await client.GetPerformanceMetricsAsync(null, null, null)).Count());
            Assert.Equal("Cluster1", (await client.GetCompleteInventoryAsync()).Single().Children.Single().Name);
            Assert.Equal(2, ((EvteToHostInstance)(await client.GetHostInventoryAsync()).Children.Single()).SocketCount);

            // Only the datastores of the snapshot, whatever the XML.
            Assert.Equal(60.0, (await client.GetDataStoreInfoAsync(null)).Single().Value["PercentUsedSpace"]);

            // The small set has health states only; the full set adds current readings.
            Assert.Equal("HealthState", (await client.GetHardwareDiscoveryAsync(true))["host-1"]["temperature:Inlet Temp"]["Readings"]);
            // Passing false selects the full set, which adds current readings next to health
            // states.
            Assert.Equal("HealthState,CurrentReading", (await client.GetHardwareDiscoveryAsync(false))["host-1"]["temperature:Inlet Temp"]["Readings"]);
            Assert.Equal(35.0, (await client.GetHardwareMonitoringAsync(false))["host-1:temperature:Inlet Temp:CurrentReading"]["Value"]);
            Assert.Equal("red", (await client.GetHardwareMonitoringAsync(true))["host-1:Network:vmnic1:HealthState"]["Value"]);

            var discovery = await client.GetObjectDiscoveryData(null, Xml);
            Assert.Equal(new[] { "datacenter-1", "domain-c1", "host-1", "vm-1", "vm-2", "datastore-1", Host }, discovery.Keys);
            Assert.Equal("5.1.0", discovery["host-1"]["config.product.version"]);
            Assert.Equal("connected", (await client.GetObjectMonitoringData(null, Xml))["host-1"]["runtime.connectionState"]);
            Assert.Equal(18.75, (await client.GetCommitmentAsync())["domain-c1"]["MemoryCommitment"]);

            // The outer dictionary holds one entry, whose value is keyed by machine id and then by
            // property path.
            var guests = await client.GetGuestInformationAsync("Guest");
            Assert.Equal("192.0.2.10", guests.Single().Value["vm-1"]["guest.ipAddress"]);
        }
    }
}
