/*
 * Exercises the shared helpers: string compression, searches over an EvteToInstance tree, list
 * splitting, recursive flattening, and registry-backed module settings with their defaults. The
 * registry test creates a uniquely named key under HKLM and deletes it in a finally block, so it
 * needs rights to write there and removes the key even when an assertion fails.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using EvteTo.MP.RestBase.Model.Inventory;
using EvteTo.MP.RestBase.Shared.Extensions;
using EvteTo.MP.RestBase.Shared.Helpers;
using Microsoft.Win32;
using Xunit;

namespace EvteTo.Tests.Shared
{
    public class HelperTests
    {
        [Fact]
        public void Zip_and_unzip_round_trip()
        {
            // The 18-character phrase is repeated 500 times, giving 9000 characters, so the zipped
            // data must be under 900 bytes. The non-ASCII letters must survive the round trip.
            string text = string.Concat(Enumerable.Repeat("inventory ünïcode ", 500));
            byte[] zipped = CompressionHelper.Zip(text);
            Assert.True(zipped.Length < text.Length / 10);
            Assert.Equal(text, CompressionHelper.Unzip(zipped));
        }

        [Fact]
        public void Hosts_and_instances_are_found_by_type_at_any_depth()
        {
            var esx1 = new EvteToHostInstance { Name = "esx1", Type = "HostSystem" };
            var esx2 = new EvteToHostInstance { Name = "esx2", Type = "HostSystem" };
            var cluster = new EvteToInstance { Name = "cl", Type = "ClusterComputeResource", Children = { esx2 } };
            // esx1 sits one level below the root and esx2 two levels, inside the cluster, so the
            // searches must descend to any depth.
            var roots = new List<EvteToInstance> { new EvteToInstance { Name = "dc", Type = "Datacenter", Children = { esx1, cluster } } };

            Assert.Equal(new[] { esx1, esx2 }, EvteToHelper.GetHosts(roots));
            Assert.Equal(new[] { esx1, esx2 }, EvteToHelper.GetHostsAsync(roots).Result);
            Assert.Same(cluster, EvteToHelper.GetInstancesByType(roots, "ClusterComputeResource").Result.Single());
            // The second argument is a chunk size. Five items in chunks of 2 give 2, 2 and a last
            // chunk of 1.
            Assert.Equal(new[] { 2, 2, 1 }, EvteToHelper.SplitList(Enumerable.Range(0, 5).ToList(), 2).Select(l => l.Count));
            // The flattening is depth-first pre-order: each parent comes before its children, and
            // cl's subtree follows esx1.
            Assert.Equal(new[] { "dc", "esx1", "cl", "esx2" }, roots.SelectRecursive(i => i.Children).Select(i => i.Name));
            Assert.Equal(new[] { 3, 2 }, Enumerable.Range(0, 5).Split(3).Select(g => g.Count()));
            // A size of zero still yields one group instead of looping or throwing.
            Assert.Single(Enumerable.Range(0, 5).Split(0));
        }

        [Fact]
        public void Registry_settings_fall_back_to_the_generic_key_and_the_defaults()
        {
            // A fresh GUID name guarantees no key exists yet, so the first reads return the
            // built-in defaults.
            string module = "test-" + Guid.NewGuid().ToString("N");
            Assert.Equal(1800, RegistryHelper.GetModuleTimeOut(module, true));
            Assert.Equal(360, RegistryHelper.GetModuleTimeOut(module, false));
            Assert.Equal(350, RegistryHelper.GetModulePBPageSize(module, false));
            try
            {
                using (RegistryKey key = Registry.LocalMachine.CreateSubKey(RegistryHelper.BASE_PATH_MODULES + module))
                {
                    key.SetValue(RegistryHelper.MODULE_TIMEOUT, 42);
                    // The debug level is stored as a string and read back as the integer 5.
                    key.SetValue(RegistryHelper.MODULE_DEBUGLEVEL, "5");
                }
                Assert.Equal(42, RegistryHelper.GetModuleTimeOut(module, true));
                Assert.Equal(5, RegistryHelper.GetModuleDebugLevel(module));
                Assert.Equal(42, EvteToHelper.RetrieveFromRegistry(RegistryHelper.BASE_PATH_MODULES + module, RegistryHelper.MODULE_TIMEOUT));
            }
            finally
            {
                Registry.LocalMachine.DeleteSubKeyTree(RegistryHelper.BASE_PATH_MODULES + module);
            }
            // After the key is deleted, the true flag gives 0 while false gave 350, so the flag
            // selects a different fallback.
            Assert.Equal(0, RegistryHelper.GetModulePBPageSize(module, true));
        }
    }
}
