/*
 * Checks the licensing view models: licensed socket counts add up from hosts through clusters to
 * the datacenter. A tri-state check state reflects the hosts below it, and setting it flows down
 * to every host.
 */
using System.Linq;
using System.Windows.Forms;
using EvteTo.MP.RestBase.Model.ViewModels;
using Xunit;

namespace EvteTo.Tests.Model
{
    public class LicensingViewModelTests
    {
        private static EsxHostViewModel Host(int sockets, bool licensed)
        {
            // The name comes from the socket count, so each host in the fixture is told apart by
            // it.
            return new EsxHostViewModel { Name = "h" + sockets, SocketCount = sockets, IsLicensed = licensed };
        }

        private static DatacenterViewModel Datacenter()
        {
            return new DatacenterViewModel
            {
                Name = "dc",
                Clusters = new[]
                {
                    new ClusterViewModel { Name = "all", EsxHosts = new[] { Host(2, true), Host(4, true) } },
                    new ClusterViewModel { Name = "mixed", EsxHosts = new[] { Host(2, false), Host(8, true) } },
                }
            };
        }

        [Fact]
        public void Counts_add_up_licensed_sockets_from_hosts_to_datacenter()
        {
            var dc = Datacenter();

            // 2 + 4 + 2 + 8 = 16 sockets; leaving out the unlicensed 2 gives 14 used.
            Assert.Equal(16, dc.SocketCount);
            Assert.Equal(14, dc.UsedSocketCount);
            Assert.Equal(8, dc.Clusters.Last().UsedSocketCount);
            // An unlicensed host counts no used sockets.
            Assert.Equal(0, Host(4, false).UsedSocketCount);
        }

        [Fact]
        public void Tri_state_reflects_hosts_and_setting_it_flows_down()
        {
            var dc = Datacenter();
            Assert.Equal(CheckState.Checked, dc.Clusters.First().IsLicensed);
            // One licensed and one unlicensed host make the cluster Indeterminate, and that mixed
            // cluster makes the datacenter Indeterminate too.
            Assert.Equal(CheckState.Indeterminate, dc.Clusters.Last().IsLicensed);
            Assert.Equal(CheckState.Indeterminate, dc.IsLicensed);

            // Setting Checked at the datacenter licenses every host of every cluster.
            dc.IsLicensed = CheckState.Checked;
            Assert.True(dc.Clusters.SelectMany(c => c.EsxHosts).All(h => h.IsLicensed));
            Assert.Equal(CheckState.Checked, dc.IsLicensed);

            // Anything but Checked unlicenses every host.
            dc.IsLicensed = CheckState.Indeterminate;
            // Reading back gives Unchecked, since every host is now unlicensed.
            Assert.Equal(CheckState.Unchecked, dc.IsLicensed);
            Assert.Equal(0, dc.UsedSocketCount);
        }
    }
}
