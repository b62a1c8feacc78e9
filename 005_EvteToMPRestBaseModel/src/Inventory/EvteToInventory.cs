/*
 * Pairs the root connection node of an inventory tree with a validity flag.
 */
namespace EvteTo.MP.RestBase.Model.Inventory
{
    public class EvteToInventory
    {
        public bool IsValidInventory { get; set; }
        public EvteToInstance Connection { get; set; }
    }
}
