namespace EvteTo.MP.RestBase.Client.Model
{
    /// <summary>
    /// Represents a datacenter object
    /// </summary>
    /// <seealso cref="EvteTo.MP.RestBase.Client.Model.EvteToBaseObject" />
    public class Datacenter : EvteToBaseObject
    {
        /// <summary>
        /// ParentFolderPath starts as an empty string rather than null and is set by whoever builds
        /// the inventory.
        /// </summary>
        public Datacenter(VimApi_51.ObjectContent obj) : base(obj)
        {
        }

        /// <summary>
        /// Gets or sets the parent folder path.
        /// </summary>
        /// <value>
        /// The parent folder path.
        /// </value>
        public string ParentFolderPath { get; set; } = string.Empty;
    }
}
