/*
 * The result of an inventory check: messages plus a validity flag that starts false, with the
 * inventory itself kept out of JSON.
 */
using System.Collections.Generic;

namespace EvteTo.MP.RestBase.Model.Inventory
{
    public class EvteToInventoryCompareResult
    {
        [Newtonsoft.Json.JsonIgnore]
        public EvteToInventory Inventory { get; set; }
        public List<string> Messages { get; set; } = new List<string>();
        public bool IsValidInventory { get; set; } = false;
    }
}
