/*
 * A cluster row over host view models, where socket totals and a tri-state license box are
 * recomputed from the hosts on each read. Setting the box writes true to every host for Checked
 * and false otherwise, so Indeterminate clears them all.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace EvteTo.MP.RestBase.Model.ViewModels
{
    public class ClusterViewModel
    {
        public IEnumerable<EsxHostViewModel> EsxHosts { get; set; }
        public string Path { get; set; }
        public string Name { get; set; }
        public int SocketCount { get { return EsxHosts.Sum(x => x.SocketCount); } }
        public int UsedSocketCount { get { return EsxHosts.Where(x => x.IsLicensed).Sum(x => x.SocketCount); } }

        [Newtonsoft.Json.JsonIgnore]
        public CheckState IsLicensed
        {
            get
            {
                var result = CheckState.Unchecked;

                int countLicensed = EsxHosts.Where(x => x.IsLicensed).Count();
                // An empty host list gives 0 == 0 and so reads as Checked; with 3 hosts and 1
                // licensed, the result is Indeterminate.
                if (countLicensed == EsxHosts.Count())
                    result = CheckState.Checked;
                else if (countLicensed == 0)
                    result = CheckState.Unchecked;
                else
                    result = CheckState.Indeterminate;

                return result;
            }

            set
            {
                foreach (var eh in EsxHosts)
                    eh.IsLicensed = value == CheckState.Checked;
            }
        }
    }
}
