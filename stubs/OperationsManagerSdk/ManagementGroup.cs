// Stands in for the Operations Manager SDK's ManagementGroup (a connection to a management server) and
// its connection settings. There is no server: every ManagementGroup made for the same server name
// shares one in-memory management group, which the caller fills through the lists below
// (EntityTypes.Classes, EntityObjects.Objects, Monitoring.Rules / Monitors, OperationalData.Alerts /
// ResolutionStates) and Name.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using Microsoft.EnterpriseManagement.Common;
using Microsoft.EnterpriseManagement.Configuration;
using Microsoft.EnterpriseManagement.ConnectorFramework;
using Microsoft.EnterpriseManagement.Monitoring;

namespace Microsoft.EnterpriseManagement
{
    public class ManagementGroupConnectionSettings
    {
        public ManagementGroupConnectionSettings(string serverName)
        {
            ServerName = serverName;
        }

        public string ServerName { get; set; }
    }

    public class ManagementGroup
    {
        private static readonly Dictionary<string, Store> Groups = new Dictionary<string, Store>(StringComparer.OrdinalIgnoreCase);
        private readonly Store _store;

        /// <summary>The state of one in-memory management group, shared by its connections.</summary>
        internal class Store
        {
            public string Name;
            public readonly List<ManagementPackClass> Classes = new List<ManagementPackClass>();
            public readonly List<MonitoringObject> Objects = new List<MonitoringObject>();
            public readonly List<ManagementPackRule> Rules = new List<ManagementPackRule>();
            public readonly List<ManagementPackMonitor> Monitors = new List<ManagementPackMonitor>();
            public readonly List<MonitoringAlert> Alerts = new List<MonitoringAlert>();
            public readonly List<MonitoringAlertResolutionState> ResolutionStates = new List<MonitoringAlertResolutionState>();
            public readonly Dictionary<Guid, MonitoringConnector> Connectors = new Dictionary<Guid, MonitoringConnector>();
            public readonly List<MonitoringConnectorSubscription> Subscriptions = new List<MonitoringConnectorSubscription>();
        }

        /// <summary>
        /// No connection is made, so this never fails for an unreachable server, unlike the SDK,
        /// which connects to the named management server. Instead, each server name, compared
        /// case-insensitively, maps to one in-memory Store that is kept for the life of the process
        /// and shared by every ManagementGroup made for that name.
        /// </summary>
        public ManagementGroup(string serverName)
        {
            if (string.IsNullOrEmpty(serverName))
                throw new ArgumentNullException(nameof(serverName));
            lock (Groups)
            {
                if (!Groups.TryGetValue(serverName, out _store))
                    Groups.Add(serverName, _store = new Store { Name = serverName });
            }
            IsConnected = true;
            EntityTypes = new EntityTypesManagement(_store);
            EntityObjects = new EntityObjectsManagement(_store);
            Monitoring = new MonitoringManagement(_store);
            OperationalData = new OperationalDataManagement(_store);
            ConnectorFramework = new ConnectorFrameworkManagement(_store);
        }

        public ManagementGroup(ManagementGroupConnectionSettings settings)
            : this((settings ?? throw new ArgumentNullException(nameof(settings))).ServerName)
        {
        }

        /// <summary>The group's name; a new group is named after its server until the caller sets it.</summary>
        public string Name
        {
            get { return _store.Name; }
            set { _store.Name = value; }
        }

        public bool IsConnected { get; private set; }

        /// <summary>
        /// Reconnect only sets IsConnected, which nothing here ever clears, whereas the SDK
        /// reconnects to the server.
        /// </summary>
        public void Reconnect()
        {
            IsConnected = true;
        }

        public EntityTypesManagement EntityTypes { get; }
        public EntityObjectsManagement EntityObjects { get; }
        public MonitoringManagement Monitoring { get; }
        public OperationalDataManagement OperationalData { get; }
        public ConnectorFrameworkManagement ConnectorFramework { get; }

        internal static ReadOnlyCollection<T> Query<T>(Store store, IEnumerable<T> items, Func<T, bool> match)
        {
            lock (store)
                return items.Where(match).ToList().AsReadOnly();
        }
    }

    public class EntityTypesManagement
    {
        private readonly ManagementGroup.Store _store;
        internal EntityTypesManagement(ManagementGroup.Store store) { _store = store; }

        public List<ManagementPackClass> Classes => _store.Classes;

        public ReadOnlyCollection<ManagementPackClass> GetClasses(ManagementPackClassCriteria criteria) =>
            ManagementGroup.Query(_store, _store.Classes, criteria.Matches);

        public ManagementPackClass GetClass(Guid id) =>
            ManagementGroup.Query(_store, _store.Classes, c => c.Id == id).FirstOrDefault()
            ?? throw new ObjectNotFoundException("No class with id " + id);
    }

    public class EntityObjectsManagement
    {
        private readonly ManagementGroup.Store _store;
        internal EntityObjectsManagement(ManagementGroup.Store store) { _store = store; }

        public List<MonitoringObject> Objects => _store.Objects;

        /// <summary>
        /// The options argument is ignored, so every matching object comes back whole in one
        /// snapshot list, while the SDK uses the options to choose what it retrieves.
        /// </summary>
        public IEnumerable<T> GetObjectReader<T>(MonitoringObjectCriteria criteria, ObjectQueryOptions options) where T : MonitoringObject =>
            ManagementGroup.Query(_store, _store.Objects, criteria.Matches).OfType<T>();

        /// <summary>
        /// The options argument is ignored here too.
        /// </summary>
        public T GetObject<T>(Guid id, ObjectQueryOptions options) where T : MonitoringObject =>
            ManagementGroup.Query(_store, _store.Objects, o => o.Id == id).OfType<T>().FirstOrDefault()
            ?? throw new ObjectNotFoundException("No object with id " + id);
    }

    public class MonitoringManagement
    {
        private readonly ManagementGroup.Store _store;
        internal MonitoringManagement(ManagementGroup.Store store) { _store = store; }

        public List<ManagementPackRule> Rules => _store.Rules;
        public List<ManagementPackMonitor> Monitors => _store.Monitors;

        public ManagementPackRule GetRule(Guid id) =>
            ManagementGroup.Query(_store, _store.Rules, r => r.Id == id).FirstOrDefault()
            ?? throw new ObjectNotFoundException("No rule with id " + id);

        public ReadOnlyCollection<ManagementPackRule> GetRules(ManagementPackRuleCriteria criteria) =>
            ManagementGroup.Query(_store, _store.Rules, criteria.Matches);

        public ManagementPackMonitor GetMonitor(Guid id) =>
            ManagementGroup.Query(_store, _store.Monitors, m => m.Id == id).FirstOrDefault()
            ?? throw new ObjectNotFoundException("No monitor with id " + id);

        public ReadOnlyCollection<ManagementPackMonitor> GetMonitors(ManagementPackMonitorCriteria criteria) =>
            ManagementGroup.Query(_store, _store.Monitors, criteria.Matches);
    }

    public class OperationalDataManagement
    {
        private readonly ManagementGroup.Store _store;
        internal OperationalDataManagement(ManagementGroup.Store store) { _store = store; }

        /// <summary>The group's alerts; reads return copies, which UpdateMonitoringAlerts saves back.</summary>
        public List<MonitoringAlert> Alerts => _store.Alerts;
        public List<MonitoringAlertResolutionState> ResolutionStates => _store.ResolutionStates;

        public ReadOnlyCollection<MonitoringAlertResolutionState> GetMonitoringAlertResolutionStates() =>
            ManagementGroup.Query(_store, _store.ResolutionStates, s => true);

        public MonitoringAlert GetMonitoringAlert(Guid id) =>
            ManagementGroup.Query(_store, _store.Alerts, a => a.Id == id).Select(a => new MonitoringAlert(a)).FirstOrDefault()
            ?? throw new ObjectNotFoundException("No alert with id " + id);

        public IList<MonitoringAlertUpdateFailure> UpdateMonitoringAlerts(IList<MonitoringAlert> alerts, string comment) =>
            Update(alerts, comment, null);

        public IList<MonitoringAlertUpdateFailure> UpdateMonitoringAlerts(IList<MonitoringAlert> alerts, string comment, MonitoringConnector connector) =>
            Update(alerts, comment, connector ?? throw new ArgumentNullException(nameof(connector)));

        private IList<MonitoringAlertUpdateFailure> Update(IList<MonitoringAlert> alerts, string comment, MonitoringConnector connector)
        {
            var failures = new List<MonitoringAlertUpdateFailure>();
            lock (_store)
            {
                foreach (MonitoringAlert alert in alerts)
                {
                    MonitoringAlert stored = _store.Alerts.FirstOrDefault(a => a.Id == alert.Id);
                    if (stored == null)
                    {
                        failures.Add(new MonitoringAlertUpdateFailure(alert));
                        continue;
                    }
                    if (!ReferenceEquals(stored, alert))
                        stored.CopyFrom(alert);
                    stored.LastModifiedBy = connector?.Name ?? _store.Name;
                    if (connector != null)
                        stored.ConnectorId = connector.Id;
                    if (comment != null)
                        stored.Comments.Add(comment);
                }
            }
            return failures.AsReadOnly();
        }
    }

    public class ConnectorFrameworkManagement
    {
        private readonly ManagementGroup.Store _store;
        internal ConnectorFrameworkManagement(ManagementGroup.Store store) { _store = store; }

        public MonitoringConnector Setup(ConnectorInfo info, Guid id)
        {
            if (info == null)
                throw new ArgumentNullException(nameof(info));
            lock (_store)
            {
                if (_store.Connectors.ContainsKey(id))
                    throw new InvalidOperationException("A connector with id " + id + " already exists");
                return _store.Connectors[id] = new MonitoringConnector(_store, info, id);
            }
        }

        public MonitoringConnector GetConnector(Guid id)
        {
            lock (_store)
                return _store.Connectors.TryGetValue(id, out MonitoringConnector connector) ? connector
                    : throw new ObjectNotFoundException("No connector with id " + id);
        }

        public void InsertConnectorSubscription(MonitoringConnectorSubscription subscription)
        {
            if (subscription == null)
                throw new ArgumentNullException(nameof(subscription));
            lock (_store)
                _store.Subscriptions.Add(subscription);
        }
    }

    /// <summary>Thrown when an id names nothing in the management group.</summary>
    public class ObjectNotFoundException : Exception
    {
        public ObjectNotFoundException(string message) : base(message) { }
    }
}
