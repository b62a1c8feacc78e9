namespace EvteTo.MP.RestBase.Client.Model
{
    /// <summary>
    /// Represents a cluster object.
    /// </summary>
    /// <seealso cref="EvteTo.MP.RestBase.Client.Model.EvteToBaseObject" />
    public class Cluster:EvteToBaseObject
    {
        /// <summary>
        /// A cluster adds no properties beyond those of the base object.
        /// </summary>
        public Cluster(VimApi_51.ObjectContent obj) : base(obj)
        {
        }
    }
}
