/*
 * A single host row, whose used socket count is SocketCount when licensed and 0 otherwise, e.g. 4
 * or 0.
 */
namespace EvteTo.MP.RestBase.Model.ViewModels
{
    public class EsxHostViewModel
    {
        public string Path { get; set; }
        public string Name { get; set; }
        public string ObjectId { get; set; }
        public int SocketCount { get; set; }
        public bool IsLicensed { get; set; }
        public int UsedSocketCount { get { return IsLicensed ? SocketCount : 0; } }
    }
}
