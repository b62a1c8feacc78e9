/*
 * An inventory host entry adding a socket count and an optional license flag; equality and hash
 * come from the base, so both are ignored.
 */
using System;

namespace EvteTo.MP.RestBase.Model.Inventory
{
    public class EvteToHostInstance : EvteToInstance, IEquatable<EvteToHostInstance>
    {
        public int SocketCount { get; set; }
        public bool? HasLicenseAssigned { get; set; }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        public bool Equals(EvteToHostInstance other)
        {
            return base.Equals(other);
        }
    }
}
