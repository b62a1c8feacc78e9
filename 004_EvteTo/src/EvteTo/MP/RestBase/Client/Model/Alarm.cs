using System.Linq;

namespace EvteTo.MP.RestBase.Client.Model
{
    /// <summary>
    /// Represents an alarm
    /// </summary>
    /// <seealso cref="EvteTo.MP.RestBase.Client.Model.EvteToBaseObject" />
    public class Alarm:EvteToBaseObject
    {
        /// <summary>
        /// The alarm definition is read from the "info" property; if that property is missing or
        /// holds another type, AlarmInfo is null.
        /// </summary>
        public Alarm(VimApi_51.ObjectContent obj) : base(obj)
        {
            AlarmInfo = _objectContent.propSet.FirstOrDefault(x => x.name == "info")?.val as VimApi_51.AlarmInfo;
        }

        /// <summary>
        /// Gets the alarm information.
        /// </summary>
        /// <value>
        /// The alarm information.
        /// </value>
        public VimApi_51.AlarmInfo AlarmInfo { get; }
    }
}
