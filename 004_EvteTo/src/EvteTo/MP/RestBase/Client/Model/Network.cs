using System.Linq;

namespace EvteTo.MP.RestBase.Client.Model
{
    /// <summary>
    /// Represents a network object.
    /// </summary>
    public class Network:EvteToBaseObject
    {
        /// <summary>
        /// Gets the network summary.
        /// </summary>
        /// <value>
        /// The network summary.
        /// </value>
        public VimApi_51.NetworkSummary NetworkSummary { get; }

        public Network(VimApi_51.ObjectContent obj) : base(obj)
        {
            // NetworkSummary is null when the "summary" property is absent or of another type.
            NetworkSummary = _objectContent.propSet.FirstOrDefault(x => x.name == "summary")?.val as VimApi_51.NetworkSummary;
        }
    }
}
