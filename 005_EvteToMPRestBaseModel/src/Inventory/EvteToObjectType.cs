/*
 * Kinds of inventory object, each given an explicit integer so its numeric value stays fixed if
 * members are reordered.
 */
namespace EvteTo.MP.RestBase.Model.Inventory
{
    public enum EvteToObjectType
    {
        Connection = 0,
        Datastore = 1,
        Datacenter = 2,
        Cluster = 3,
        Domain = 4,
        Host = 5,
        Folder = 6
    }
}
