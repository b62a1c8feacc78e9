// Stands in for the Operations Manager SDK's connector framework: connectors, their subscriptions and
// the alerts they receive, kept by the in-memory management group of ManagementGroup.cs.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using Microsoft.EnterpriseManagement.Common;
using Microsoft.EnterpriseManagement.Monitoring;

namespace Microsoft.EnterpriseManagement.ConnectorFramework
{
    /// <summary>What a connector is set up with.</summary>
    public class ConnectorInfo
    {
        public string Name { get; set; }
    }

    /// <summary>
    /// A subscription of a connector to the group's alerts; Criteria (over MonitoringAlert, e.g.
    /// "ResolutionState = 0") chooses them, and a null Criteria takes every alert.
    /// </summary>
    public class MonitoringConnectorSubscription
    {
        public Guid MonitoringConnectorId { get; set; }
        public string Criteria { get; set; }
    }

    /// <summary>A copy of an alert as a connector receives it; update it through the group's OperationalData.</summary>
    public class ConnectorMonitoringAlert : MonitoringAlert
    {
        internal ConnectorMonitoringAlert(MonitoringAlert alert) : base(alert) { }
    }

    /// <summary>A connector: it receives the alerts its subscriptions choose until it acknowledges them.</summary>
    public class MonitoringConnector
    {
        private readonly ManagementGroup.Store _store;
        internal readonly HashSet<Guid> Acknowledged = new HashSet<Guid>();

        internal MonitoringConnector(ManagementGroup.Store store, ConnectorInfo info, Guid id)
        {
            _store = store;
            Id = id;
            Name = info.Name;
        }

        public Guid Id { get; }
        public string Name { get; }
        public bool Initialized { get; private set; }

        public void Initialize()
        {
            Initialized = true;
        }

        public ReadOnlyCollection<ConnectorMonitoringAlert> GetMonitoringAlerts()
        {
            if (!Initialized)
                throw new InvalidOperationException("Connector " + Name + " is not initialized");
            lock (_store)
            {
                var filters = _store.Subscriptions.Where(s => s.MonitoringConnectorId == Id)
                    .Select(s => s.Criteria == null ? (Func<object, bool>)(o => true) : CriteriaParser.Parse(s.Criteria, typeof(MonitoringAlert)))
                    .ToList();
                return _store.Alerts.Where(a => !Acknowledged.Contains(a.Id) && filters.Any(f => f(a)))
                    .Select(a => new ConnectorMonitoringAlert(a)).ToList().AsReadOnly();
            }
        }

        /// <summary>Marks the alerts as received by this connector, so they are no longer returned.</summary>
        public void AcknowledgeMonitoringAlerts(ICollection<ConnectorMonitoringAlert> alerts)
        {
            if (alerts == null)
                throw new ArgumentNullException(nameof(alerts));
            lock (_store)
                foreach (ConnectorMonitoringAlert alert in alerts)
                    Acknowledged.Add(alert.Id);
        }
    }
}
