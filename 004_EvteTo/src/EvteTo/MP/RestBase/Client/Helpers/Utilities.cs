using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Threading.Tasks;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using VimApi_51;
using EvteTo.MP.RestBase.Client.Model;
using EvteTo.MP.RestBase.Model.Inventory;
using EvteTo.MP.RestBase.Shared;

namespace EvteTo.MP.RestBase.Client.Helpers
{
    /// <summary>
    /// Helpers of the clients: recordings read from file, host names and URLs, and the inventory
    /// trees built from property collector results.
    /// </summary>
    public static class Utilities
    {
        /// <summary>
        /// Recordings keep the VimApi_51 type of every value held as object (such as
        /// DynamicProperty.val) in "$type", and enum values as their names.
        /// </summary>
        private static readonly JsonSerializerSettings RecordingSettings = new JsonSerializerSettings
        {
            TypeNameHandling = TypeNameHandling.Auto,
            Converters = { new StringEnumConverter() }
        };

        /// <summary>
        /// Reads a recording. A missing file throws FileNotFoundException to the caller.
        /// </summary>
        public static async Task<T> LoadFromFile<T>(string fileName, string folderName)
        {
            using (var reader = new StreamReader(Path.Combine(folderName, fileName)))
                return JsonConvert.DeserializeObject<T>(await reader.ReadToEndAsync(), RecordingSettings);
        }

        /// <summary>
        /// The folder of a host's recordings: Recordings/&lt;host name&gt; beside the program. A URL
        /// gives its host part, so "vc01" and "https://vc01/sdk" share one folder.
        /// </summary>
        public static string HostUrlToFolderName(string hostUrl)
        {
            var name = hostUrl.Contains("://") ? new Uri(hostUrl).Host : hostUrl;
            foreach (var c in Path.GetInvalidFileNameChars())
                name = name.Replace(c, '_');
            return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Recordings", name);
        }

        /// <summary>
        /// MD5 of the UTF-8 text as lower-case hex; names the recording of one request.
        /// </summary>
        public static string GetChecksum(string value)
        {
            using (var md5 = MD5.Create())
                return string.Concat(md5.ComputeHash(Encoding.UTF8.GetBytes(value ?? string.Empty)).Select(b => b.ToString("x2")));
        }

        /// <summary>
        /// The SDK URL of a host name; a host that already has a scheme is a URL and is kept.
        /// </summary>
        public static string GetUrlHost(string host)
        {
            return host.Contains("://") ? host : $"https://{host}/sdk";
        }

        /// <summary>
        /// Builds the tree datacenter, cluster or compute resource, host, virtual machine.
        /// </summary>
        public static Task<IEnumerable<EvteToInstance>> ConvertObjectToInventory(ObjectContent[] inventory, ILogger logger)
        {
            var byId = ById(inventory);
            var result = new List<EvteToInstance>();
            foreach (var dc in inventory.Where(x => x.obj.type == "Datacenter"))
            {
                var dcInstance = NewInstance<EvteToInstance>(dc, null, string.Empty);
                foreach (var cr in inventory.Where(x => (x.obj.type == "ClusterComputeResource" || x.obj.type == "ComputeResource") && FindDatacenter(x, byId) == dc))
                {
                    var crInstance = NewInstance<EvteToInstance>(cr, dc.obj.Value, dcInstance.Path);
                    crInstance.Children = References(cr, "host").Where(h => byId.ContainsKey(h.Value))
                        .Select(h => HostInstance(byId[h.Value], cr.obj.Value, crInstance.Path, byId)).ToList();
                    dcInstance.Children.Add(crInstance);
                }
                result.Add(dcInstance);
            }
            logger.TraceEvent(TraceEventType.Verbose, 1001, $"Inventory of {result.Count} datacenters built from {inventory.Length} objects.");
            return Task.FromResult<IEnumerable<EvteToInstance>>(result);
        }

        /// <summary>
        /// The hosts of a host connection, each with the virtual machines found in the same data.
        /// </summary>
        public static Task<List<EvteToInstance>> ConvertToHostInventory(IEnumerable<ObjectContent> data)
        {
            var byId = ById(data);
            return Task.FromResult(data.Where(x => x.obj.type == "HostSystem").Select(x => HostInstance(x, null, string.Empty, byId)).ToList());
        }

        /// <summary>
        /// Space figures of each datastore, in gigabytes and percent, keyed by its object id.
        /// </summary>
        public static Task<Dictionary<string, Dictionary<string, object>>> ConvertToDatastoreInfo(IEnumerable<Datastore> datastores)
        {
            var result = new Dictionary<string, Dictionary<string, object>>();
            foreach (var ds in datastores)
                result[ds.ObjectValue] = new Dictionary<string, object>
                {
                    { "ObjectId", ds.ObjectValue },
                    { "name", ds.DisplayName },
                    { "CapacityGB", ds.CalculatedCapacity },
                    { "FreeSpaceGB", ds.CalculatedFreeSpace },
                    { "UsedSpaceGB", ds.UsedSpace },
                    { "PercentFreeSpace", ds.PercentFreeSpace },
                    { "PercentUsedSpace", ds.PercentUsedSpace }
                };
            return Task.FromResult(result);
        }

        /// <summary>
        /// Drops the objects that have no parent (such as the root folder or orphaned machines).
        /// </summary>
        public static Task<IEnumerable<ObjectContent>> FilterParentlessObjects(IEnumerable<ObjectContent> data, ILogger logger)
        {
            var result = data.Where(x => (x.propSet?.FirstOrDefault(p => p.name == "parent")?.val as ManagedObjectReference)?.Value != null).ToList();
            logger.TraceEvent(TraceEventType.Verbose, 1002, $"{data.Count() - result.Count} objects without a parent left out.");
            return Task.FromResult<IEnumerable<ObjectContent>>(result);
        }

        private static Dictionary<string, ObjectContent> ById(IEnumerable<ObjectContent> data)
        {
            return data.GroupBy(x => x.obj.Value).ToDictionary(g => g.Key, g => g.First());
        }

        private static IEnumerable<ManagedObjectReference> References(ObjectContent item, string property)
        {
            return item.propSet?.FirstOrDefault(p => p.name == property)?.val as ManagedObjectReference[] ?? new ManagedObjectReference[0];
        }

        private static ObjectContent FindDatacenter(ObjectContent item, Dictionary<string, ObjectContent> byId)
        {
            var parent = new EvteToBaseObject(item).Parent;
            while (parent != null && byId.TryGetValue(parent.Value, out var next))
            {
                if (next.obj.type == "Datacenter")
                    return next;
                parent = new EvteToBaseObject(next).Parent;
            }
            return null;
        }

        private static T NewInstance<T>(ObjectContent item, string parentId, string parentPath) where T : EvteToInstance, new()
        {
            var name = new EvteToBaseObject(item).DisplayName;
            return new T { Name = name, ObjectId = item.obj.Value, Type = item.obj.type, ParentObjectId = parentId, Path = parentPath + "/" + name };
        }

        private static EvteToInstance HostInstance(ObjectContent host, string parentId, string parentPath, Dictionary<string, ObjectContent> byId)
        {
            var instance = NewInstance<EvteToHostInstance>(host, parentId, parentPath);
            instance.SocketCount = (host.propSet?.FirstOrDefault(p => p.name == "hardware.cpuInfo")?.val as HostCpuInfo)?.numCpuPackages ?? 0;
            foreach (var vm in References(host, "vm").Where(v => byId.ContainsKey(v.Value)))
            {
                var vmInstance = NewInstance<EvteToVirtualMachineInstance>(byId[vm.Value], host.obj.Value, instance.Path);
                vmInstance.Host = instance.Name;
                instance.Children.Add(vmInstance);
            }
            return instance;
        }
    }
}
