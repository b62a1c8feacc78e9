/*
 * An inventory entry for a virtual machine that adds a Host name; equality and hash come from the
 * base, so Host is ignored.
 */
using System;

namespace EvteTo.MP.RestBase.Model.Inventory
{
    public class EvteToVirtualMachineInstance : EvteToInstance, IEquatable<EvteToVirtualMachineInstance>
    {
        public string Host { get; set; }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        public bool Equals(EvteToVirtualMachineInstance other)
        {
            return base.Equals(other);
        }
    }
}
