namespace EvteTo.MP.RestBase.Client.Model
{
    /// <summary>
    /// Represents a ResourcePool object.
    /// </summary>
    /// <seealso cref="EvteTo.MP.RestBase.Client.Model.EvteToBaseObject" />
    public class ResourcePool:EvteToBaseObject
    {
        /// <summary>
        /// Gets an object that identifies the owner of this resource pool.
        /// The owner can be the compute resource or parent resource pool. 
        /// If it is a compute resource, it can be a cluster if the resource
        /// pool is a child resource pool of the root resource pool, a host if
        /// the resource pool is the root resource pool of a standalone host, or
        /// null if the host belongs to a cluster. If it is a resource pool, it is
        /// a non-root resource pool.
        /// </summary>
        public object Owner { get; set; } = null;

        /// <summary>
        /// Gets the parent datacenter.
        /// </summary>
        /// <value>
        /// The parent data center.
        /// </value>
        public VimApi_51.ManagedObjectReference ParentDataCenter { get; }

        /// <summary>
        /// Gets a value indicating whether the owner is a cluster.
        /// </summary>
        public bool OwnerIsCluster { get; }

        /// <summary>
        /// Gets a value indicating whether the owner is a host.
        /// </summary>
        public bool OwnerIsHost { get; }

        /// <summary>
        /// The constructor sets nothing specific to resource pools. ParentDataCenter,
        /// OwnerIsCluster and OwnerIsHost stay at their defaults (null, false, false), and Owner
        /// stays null unless a caller assigns it.
        /// </summary>
        public ResourcePool(VimApi_51.ObjectContent obj) : base(obj)
        {
        }
    }
}
