/*
 * A node of the inventory tree holding identity fields, a path, a parent id and a list of child
 * nodes that starts empty rather than null.
 */
using System;
using System.Collections.Generic;

namespace EvteTo.MP.RestBase.Model.Inventory
{
    public class EvteToInstance : IEquatable<EvteToInstance>
    {
        public string Name { get; set; }
        public string ObjectId { get; set; }
        public string ParentObjectId { get; set; }
        public string Path { get; set; }
        public string Type { get; set; }

        /// <summary>
        /// Instances match when Name, ObjectId and Type are all equal, with two nulls counting as
        /// equal; Path, ParentObjectId and Children are not compared.
        /// </summary>
        public bool Equals(EvteToInstance other)
        {
            if (other == null) return false;
            if (this.Name == other.Name && this.ObjectId == other.ObjectId && this.Type == other.Type)
                return true;
            else
                return false;
        }

        public override int GetHashCode()
        {
            // A null Name, ObjectId or Type counts as 0, as Equals accepts nulls for them.
            return (Name?.GetHashCode() ?? 0) ^ (ObjectId?.GetHashCode() ?? 0) ^ (Type?.GetHashCode() ?? 0);
        }

        public List<EvteToInstance> Children { get; set; } = new List<EvteToInstance>();
    }
}
