/*
 * Checks that inventory instances compare equal on name, object id and type alone, so a hash set
 * keeps one of two such instances. It also checks how a compare result serializes to JSON.
 */
using System.Collections.Generic;
using EvteTo.MP.RestBase.Model.Inventory;
using Xunit;

namespace EvteTo.Tests.Model
{
    public class InventoryTests
    {
        [Fact]
        public void Instances_are_equal_on_name_id_and_type_only()
        {
            var a = new EvteToHostInstance { Name = "esx1", ObjectId = "host-1", Type = "Host", Path = "/a", SocketCount = 2 };
            var b = new EvteToHostInstance { Name = "esx1", ObjectId = "host-1", Type = "Host", Path = "/b", ParentObjectId = "x" };
            var vm = new EvteToVirtualMachineInstance { Name = "esx1", ObjectId = "vm-1", Type = "Host" };

            // Path, ParentObjectId and SocketCount differ, yet the instances are equal.
            Assert.True(a.Equals(b));
            Assert.Equal(a.GetHashCode(), b.GetHashCode());
            // Same name and type but a different ObjectId, so not equal.
            Assert.False(a.Equals(vm));
            Assert.False(a.Equals((EvteToInstance)null));
            // Equal instances share a hash code, so the set keeps one.
            Assert.Single(new HashSet<EvteToInstance> { a, b });

            var inventory = new EvteToInventory { Connection = new EvteToInstance { Name = "vc", ObjectId = "vc-1", Type = "Connection", Children = { a, vm } } };
            // The compare result leaves its inventory out of JSON.
            Assert.Equal("{\"Messages\":[],\"IsValidInventory\":false}", Newtonsoft.Json.JsonConvert.SerializeObject(new EvteToInventoryCompareResult { Inventory = inventory }));
        }
    }
}
