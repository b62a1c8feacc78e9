/*
 * Wraps an inventory instance, keeping the constructor's reference in a private read-only field.
 */
using EvteTo.MP.RestBase.Model.Inventory;

namespace EvteTo.MP.RestBase.Model.ViewModels
{
    public class EvteToInstanceViewModel
    {
        private readonly EvteToInstance _instance;

        public EvteToInstanceViewModel(EvteToInstance instance)
        {
            _instance = instance;
        }
    }
}
