/*
 * Exposes the Name and ObjectId of a wrapped inventory's connection, reading through on every get,
 * so Connection must be set by then or the getter throws.
 */
using EvteTo.MP.RestBase.Model.Inventory;

namespace EvteTo.MP.RestBase.Model.ViewModels
{
    public class EvteToInventoryViewModel
    {
        private readonly EvteToInventory _inventory;

        public string Name
        {
            get
            {
                return _inventory.Connection.Name;
            }
        }

        public string ObjectId
        {
            get
            {
                return _inventory.Connection.ObjectId;
            }
        }

        public EvteToInventoryViewModel(EvteToInventory inventory)
        {
            _inventory = inventory;
        }
    }
}
