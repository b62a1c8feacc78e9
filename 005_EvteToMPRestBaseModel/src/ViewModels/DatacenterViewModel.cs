/*
 * A datacenter row over cluster view models, summing their socket counts and deriving its
 * tri-state license box from theirs each time it is read.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace EvteTo.MP.RestBase.Model.ViewModels
{
    public class DatacenterViewModel
    {
        public IEnumerable<ClusterViewModel> Clusters { get; set; }
        public string Path { get; set; }
        public string Name { get; set; }
        public int SocketCount { get { return Clusters.Sum(x => x.SocketCount); } }
        public int UsedSocketCount { get { return Clusters.Sum(x => x.UsedSocketCount); } }

        [Newtonsoft.Json.JsonIgnore]
        public CheckState IsLicensed
        {
            get
            {
                var result = CheckState.Unchecked;

                int countLicensedChecked = Clusters.Where(x => x.IsLicensed == CheckState.Checked).Count();
                int countLicensedUnchecked = Clusters.Where(x => x.IsLicensed == CheckState.Unchecked).Count();

                // This is Checked only if every cluster is Checked and Unchecked only if every one
                // is Unchecked. For example, one Checked and one Unchecked cluster give
                // Indeterminate, and no clusters at all give Checked.
                if (countLicensedChecked == Clusters.Count())
                    result = CheckState.Checked;
                else if (countLicensedUnchecked == Clusters.Count())
                    result = CheckState.Unchecked;
                else
                    result = CheckState.Indeterminate;

                return result;
            }
            set
            {
                // Each cluster maps the value to true only for Checked, so Indeterminate
                // unlicenses every host.
                foreach (var cluster in Clusters)
                    cluster.IsLicensed = value;
            }
        }
    }
}
