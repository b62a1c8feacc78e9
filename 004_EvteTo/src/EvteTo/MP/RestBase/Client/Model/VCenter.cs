/*
 * Holds the connection settings for one server and the Datacenter objects built from retrieved
 * contents. All constructors route through InitVCenter, which reads settings from fixed array
 * positions and wraps each datacenter entry. VCenterInfo, VCenterMOR and TriggeredAlarmStates are
 * set by callers after construction.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using VimApi_51;

namespace EvteTo.MP.RestBase.Client.Model
{
    public class VCenter
    {
        public string Url { get; private set; } = String.Empty;

        public string Password { get; private set; } = String.Empty;

        /// <summary>
        /// Stays null unless a constructor gets datacenter contents or the Datacenters setter is
        /// used, so the getter can return null.
        /// </summary>
        private IList<Datacenter> _datacenters = null;

        private string userName = String.Empty;

        public List<GenericAlarmState> TriggeredAlarmStates { get; set; } = null;

        public AboutInfo VCenterInfo { get; set; } = null;

        public ManagedObjectReference VCenterMOR { get; set; } = null;

        public VCenter(ObjectContent[] objDataCenters)
        {
            InitVCenter(null, objDataCenters);
        }

        public VCenter(string[] args)
        {
            InitVCenter(args, null);
        }

        public VCenter(string Url, string Username, string Password, AboutInfo VCenterAboutInfo)
        {
            // The null slots fill the positions InitVCenter skips, so Url, Username and Password
            // land at indexes 1, 3 and 5.
            this.InitVCenter(new string[] { null, Url, null, Username, null, Password }, null);
            this.VCenterInfo = VCenterAboutInfo;
        }

        public VCenter(string[] args, ObjectContent[] objDataCenters)
        {
            InitVCenter(args, objDataCenters);
        }

        /// <summary>
        /// Only indexes 1, 3 and 5 are read, so args needs at least six entries or
        /// IndexOutOfRangeException is thrown. The other slots are ignored.
        /// </summary>
        private void InitVCenter(string[] args, ObjectContent[] objDataCenters)
        {
            if (args != null)
            {
                Url = args[1];
                userName = args[3];
                Password = args[5];
            }

            // Each entry becomes its own Datacenter in input order. A null array leaves
            // _datacenters unchanged.
            if (objDataCenters != null)
            {
                _datacenters = new List<Datacenter>();
                foreach (var item in objDataCenters)
                {
                    _datacenters.Add(new Datacenter(item));
                }
            }
        }

        public string UserName
        {
            get { return userName; }
        }

        public IEnumerable<Datacenter> Datacenters
        {
            get
            {
                return _datacenters;
            }
            set
            {
                // ToList copies the sequence, so later changes to the caller's collection are not
                // seen. A null value throws ArgumentNullException.
                _datacenters = value.ToList<Datacenter>();
            }
        }
    }
}
