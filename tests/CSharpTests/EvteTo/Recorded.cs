/*
 * Shared fixtures for the recording tests: the host name, the logger source that names the
 * recording files, and an Xml type list. It also builds sessions and emulated clients, and loads
 * one object of the complete snapshot.
 */
using System.Linq;
using VimApi_51;
using EvteTo.MP.RestBase.Client;
using EvteTo.MP.RestBase.Client.Helpers;
using EvteTo.MP.RestBase.Shared.Services;

namespace EvteTo.Tests.Client
{
    /// <summary>The shipped recordings of the host "emulated-vcenter" (004_EvteTo/src/Recordings).</summary>
    internal static class Recorded
    {
        public const string Host = "emulated-vcenter";
        public const string Source = "JalteVel EvteTo Collector";
        /// <summary>
        /// Asks for six types; discovery tests rely on their order for the order of keys.
        /// </summary>
        public const string Xml = "<DataObjects><DataObject Type=\"Datacenter\" /><DataObject Type=\"ClusterComputeResource\" /><DataObject Type=\"HostSystem\" /><DataObject Type=\"VirtualMachine\" /><DataObject Type=\"Datastore\" /><DataObject Type=\"Connection\" /></DataObjects>";

        /// <summary>
        /// A new session is built on every read.
        /// </summary>
        public static EmulatedEvteToSession Session => new EmulatedEvteToSession(Host, "administrator");

        public static Logger Logger(string suffix = "") => new Logger(Source + suffix, "Operations Manager");

        public static IEvteToClient Emulated(string suffix = "") => new EmulatedEvteToClient(Logger(suffix), Session);

        /// <summary>One object of the complete snapshot, read back through the recording settings.</summary>
        public static ObjectContent Object(string id) =>
            Utilities.LoadFromFile<ObjectContent[]>(Source + " Complete.json", Utilities.HostUrlToFolderName(Host)).Result.Single(x => x.obj.Value == id);
    }
}
