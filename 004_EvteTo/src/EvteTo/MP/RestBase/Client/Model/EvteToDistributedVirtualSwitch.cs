/*
 * Adds a switch's summary, config and configStatus entries, read once from the propSet when the
 * object is built.
 */
using System.Linq;
using VimApi_51;
using EvteTo.MP.Commons;

namespace EvteTo.MP.RestBase.Client.Model
{
    public class EvteToDistributedVirtualSwitch : EvteToBaseObject
    {
        public EvteToDistributedVirtualSwitch(ObjectContent obj) : base(obj)
        {
            DVSSummary = obj.propSet.FirstOrDefault(x => x.name == "summary")?.val as DVSSummary;
            DVSConfigInfo = obj.propSet.FirstOrDefault(x => x.name == "config")?.val as DVSConfigInfo;
            // ConfigStatus is null when no configStatus entry exists.
            ConfigStatus = obj.propSet.FirstOrDefault(x => x.name == "configStatus")?.val.ToString();
        }

        public string ConfigStatus { get; }
        public DVSSummary DVSSummary { get; }
        /// <summary>
        /// Has a setter, unlike the others, so a caller can replace the config after construction.
        /// </summary>
        public DVSConfigInfo DVSConfigInfo { get; set; }
    }
}
