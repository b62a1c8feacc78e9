/*
 * Static helpers for cutting lists into chunks, deep-copying serializable objects, searching an
 * EvteToInstance tree and reading a machine-wide registry value. The tree searches recurse through
 * Children depth-first and stop descending at a match, so nodes beneath a matching instance are
 * never examined.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading.Tasks;
using Microsoft.Win32;
using EvteTo.MP.RestBase.Model.Inventory;

namespace EvteTo.MP.RestBase.Shared.Helpers
{
    public class EvteToHelper
    {
        public static IEnumerable<List<T>> SplitList<T>(List<T> source, int nSize = 30)
        {
            // Yields new lists of consecutive ranges: 65 items with nSize 30 give 30, 30 and 5,
            // and an empty list yields nothing.
            for (int i = 0; i < source.Count; i += nSize)
            {
                yield return source.GetRange(i, Math.Min(nSize, source.Count - i));
            }
        }
        public static T DeepCopy<T>(T obj)
        {
            // Checks the declared type T, not the runtime type of obj, then round-trips obj
            // through BinaryFormatter to get an independent object graph.
            if (!typeof(T).IsSerializable)
            {
                throw new Exception("The source object must be serializable");
            }

            if (ReferenceEquals(obj, null))
            {
                throw new Exception("The source object must not be null");
            }

            T result = default(T);
            using (var memoryStream = new MemoryStream())
            {
                var formatter = new BinaryFormatter();
                formatter.Serialize(memoryStream, obj);
                // Rewinds to the start so Deserialize reads what Serialize just wrote.
                memoryStream.Seek(0, SeekOrigin.Begin);
                result = (T)formatter.Deserialize(memoryStream);
                memoryStream.Close();
            }

            return result;
        }

        public static async Task<IEnumerable<EvteToInstance>> GetInstancesByType(IEnumerable<EvteToInstance> instances, string type)
        {
            List<EvteToInstance> result = new List<EvteToInstance>();
            // Async only in signature: it awaits nothing but its own recursive calls. A matching
            // instance is added and its children skipped; a non-matching one is searched through
            // its Children.
            foreach (var instance in instances)
            {

                if (instance.Type == type)
                {
                    if (type == "HostSystem")
                        result.Add(instance as EvteToHostInstance);
                    else
                        result.Add(instance);
                }
                else
                    result.AddRange(await GetInstancesByType(instance.Children, type));
            }
            return result;
        }

        public static async Task<IEnumerable<EvteToHostInstance>> GetHostsAsync(IEnumerable<EvteToInstance> instances)
        {
            List<EvteToHostInstance> result = new List<EvteToHostInstance>();
            foreach (var instance in instances)
            {

                // HostSystem instances are cast with as and collected; other instances are
                // searched through their Children.
                if (instance.Type == "HostSystem")
                    result.Add(instance as EvteToHostInstance);
                else
                    result.AddRange(await GetHostsAsync(instance.Children));

            }
            return result;
        }

        public static IEnumerable<EvteToHostInstance> GetHosts(IEnumerable<EvteToInstance> instances)
        {
            List<EvteToHostInstance> result = new List<EvteToHostInstance>();
            foreach (var instance in instances)
            {

                if (instance.Type == "HostSystem")
                    result.Add(instance as EvteToHostInstance);
                else
                    result.AddRange(GetHosts(instance.Children));
            }
            return result;
        }
        public static object RetrieveFromRegistry(string path, string property)
        {
            // Opens HKEY_LOCAL_MACHINE in the process's default registry view, unlike
            // RegistryHelper.GetValue, which forces the 64-bit view. Returns null when the subkey
            // or the value is missing.
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(path))
            {
                if (key == null)
                    return null;
                return key.GetValue(property);
            }
        }
    }
}
