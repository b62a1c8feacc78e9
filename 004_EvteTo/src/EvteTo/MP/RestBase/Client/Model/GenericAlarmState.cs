namespace EvteTo.MP.RestBase.Client.Model
{
    /// <summary>
    /// Represents an alarm on EvteTo object.
    /// </summary>
    public class GenericAlarmState
    {
        /// <summary>
        /// This wraps an alarm state as given; Alarm and ParentEntityDisplayName start null and are
        /// filled in later by the caller.
        /// </summary>
        public GenericAlarmState(VimApi_51.AlarmState obj)
        {
            AlarmState = obj;
        }

        /// <summary>
        /// Gets or sets the state of the alarm.
        /// </summary>
        /// <value>
        /// The state of the alarm.
        /// </value>
        public VimApi_51.AlarmState AlarmState { get; set; } = null;

        /// <summary>
        /// Gets or sets the alarm.
        /// </summary>
        /// <value>
        /// The alarm.
        /// </value>
        public Alarm Alarm { get; set; } = null;

        /// <summary>
        /// Gets or sets the display name of the parent entity.
        /// </summary>
        /// <value>
        /// The display name of the parent entity.
        /// </value>
        public string ParentEntityDisplayName { get; set; }
    }
}
