/*
 * Builds a view model tree in memory, with one datacenter holding two clusters of two hosts each,
 * and prints socket and licensing figures at each level. It then sets the datacenter's licensing
 * state and prints again.
 */
using System;
using EvteTo.MP.RestBase.Model.ViewModels;

namespace ModelExample
{
    /// <summary>
    /// Builds a datacenter of two clusters of licensed and unlicensed hosts and prints the licensing figures.
    /// </summary>
    internal static class Program
    {
        private static EsxHostViewModel Host(string name, int sockets, bool licensed)
        {
            // Path is "/dc/" plus the host name, and sockets and the licensed flag come straight
            // from the arguments.
            return new EsxHostViewModel { Name = name, Path = "/dc/" + name, SocketCount = sockets, IsLicensed = licensed };
        }

        private static void Print(DatacenterViewModel dc)
        {
            Console.WriteLine("datacenter {0}: sockets {1}, used {2}, licensed {3}", dc.Name, dc.SocketCount, dc.UsedSocketCount, dc.IsLicensed);
            foreach (var cluster in dc.Clusters)
            {
                Console.WriteLine("  cluster {0}: sockets {1}, used {2}, licensed {3}", cluster.Name, cluster.SocketCount, cluster.UsedSocketCount, cluster.IsLicensed);
                foreach (var host in cluster.EsxHosts)
                    Console.WriteLine("    host {0}: sockets {1}, used {2}, licensed {3}", host.Name, host.SocketCount, host.UsedSocketCount, host.IsLicensed);
            }
        }

        private static void Main()
        {
            // The Test cluster mixes an unlicensed two-socket host with a licensed one-socket
            // host, while both Production hosts are licensed.
            var dc = new DatacenterViewModel
            {
                Name = "Datacenter1",
                Clusters = new[]
                {
                    new ClusterViewModel { Name = "Production", EsxHosts = new[] { Host("esx01", 2, true), Host("esx02", 4, true) } },
                    new ClusterViewModel { Name = "Test", EsxHosts = new[] { Host("esx03", 2, false), Host("esx04", 1, true) } },
                }
            };
            Print(dc);

            Console.WriteLine("-- licensing the whole datacenter");
            // Licensing is set through a CheckState, the same value the datacenter line prints,
            // and the second Print shows the figures after that change.
            dc.IsLicensed = System.Windows.Forms.CheckState.Checked;
            Print(dc);
        }
    }
}
