/*
 * Runs discovery on the recorded data of one emulated host, turns the result into property bags
 * and prints one of them as XML. It then logs in to and out of a local server started on a free
 * port.
 */
using System;
using System.Linq;
using EvteTo.MP.RestBase.Client;
using EvteTo.MP.RestBase.Shared.Helpers;
using EvteTo.MP.RestBase.Shared.Services;
using VCenterStandIn;

namespace EvteToExample
{
    /// <summary>
    /// The emulated client on the shipped recordings of "emulated-vcenter" gives discovery data, which
    /// ModuleHelpers turns into property bag XML; then an EvteToSession logs in to and out of the
    /// vCenter stand-in on 127.0.0.1.
    /// </summary>
    internal static class Program
    {
        private const string DataObjects = "<DataObjects><DataObject Type=\"Datacenter\" /><DataObject Type=\"ClusterComputeResource\" /><DataObject Type=\"HostSystem\" /><DataObject Type=\"VirtualMachine\" /><DataObject Type=\"Datastore\" /><DataObject Type=\"Connection\" /></DataObjects>";

        private static void Main()
        {
            var logger = new Logger("JalteVel EvteTo Collector", "Operations Manager");
            IEvteToClient client = new EmulatedEvteToClientFullSet(logger, new EmulatedEvteToSession("emulated-vcenter", "administrator"));

            // Result blocks until the task ends, and an exception from the call arrives wrapped in
            // an AggregateException.
            var discovery = client.GetObjectDiscoveryData(null, DataObjects).Result;
            foreach (var item in discovery)
                Console.WriteLine("{0,-18} {1,-24} {2}", item.Key, item.Value["ObjectType"], item.Value["name"]);

            var bags = ModuleHelpers.ToPropertyBagDataItemCollection(discovery).ToArray();
            Console.WriteLine("-- {0} property bags; the host's:", bags.Length);
            // Finds the bag of "host-1" by the key's position, which holds only while the bags
            // come out one per entry, in the dictionary's key order.
            Console.WriteLine(ModuleHelpers.GetOutpuXmlFromPb(new[] { bags[Array.IndexOf(discovery.Keys.ToArray(), "host-1")] }));

            // The using block disposes the server after the logout, so the session has to finish
            // inside it.
            using (var server = new VCenterServer(VCenterServer.FreePort(), "administrator", "secret").Start())
            {
                var session = new EvteToSession(server.Url, "administrator", "secret");
                Console.WriteLine("-- logged in to {0} as {1} (session {2})", session.ServiceContent.about.fullName, session.Session.userName, session.Session.key);
                session.Logout();
                Console.WriteLine("-- logged out");
            }
        }
    }
}
