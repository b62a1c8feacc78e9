/*
 * Wraps one Operations Manager SDK management group behind methods that read classes, rules,
 * monitors, monitoring objects, alerts and resolution states, and that set up connectors,
 * subscriptions and alert updates. Both constructors store connection settings, and one private
 * property holds the live group that every method shares. Nearly every public method first
 * rebuilds that group from the stored settings when it is null and reconnects it when IsConnected
 * is false. It then makes one blocking SDK call and wraps the result in Task.FromResult. Some
 * lookups chain: a class resolved by name or id feeds a monitoring object query, and the
 * single-alert update funnels into the list update.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Threading.Tasks;
using System.Linq;

using Microsoft.EnterpriseManagement;
using Microsoft.EnterpriseManagement.Configuration;
using Microsoft.EnterpriseManagement.Monitoring;
using Microsoft.EnterpriseManagement.ConnectorFramework;
using Microsoft.EnterpriseManagement.Common;

namespace EvteTo.MP.RestBase.Shared.Services
{
    /// <summary>
    /// SCOM Service
    /// </summary>
    public class ScomService : IScomService
    {
        /// <summary>
        /// Every method that finds _managementGroup null builds a fresh group from these settings.
        /// Both constructors reject null before storing them, so the rebuild always has settings to
        /// use.
        /// </summary>
        private readonly ManagementGroupConnectionSettings _managementGroupConnectionSettings;

        /// <summary>
        /// Management Group with all SCOM access providers
        /// </summary>
        private ManagementGroup _managementGroup { get; set; }

        #region Constructors

        /// <summary>
        /// Create SCOM service by management server
        /// </summary>
        /// <param name="managementServerName">Management server name</param>
        public ScomService(string managementServerName)
        {
            // Settings for the server are kept, so later calls can rebuild the management group
            // from them when it is null, as for the settings constructor.
            _managementGroupConnectionSettings = new ManagementGroupConnectionSettings(managementServerName ?? throw new ArgumentNullException(nameof(managementServerName)));
            // Unlike the settings constructor, this connection attempt is not inside a try block.
            // An unreachable server therefore makes this constructor throw.
            _managementGroup = new ManagementGroup(managementServerName);
        }

        /// <summary>
        /// Create SCOM service by connection string
        /// </summary>
        /// <param name="connectionSettings">Connection settings</param>
        public ScomService(ManagementGroupConnectionSettings connectionSettings)
        {
            // A null argument is rejected before any connection attempt is made.
            _managementGroupConnectionSettings = connectionSettings ?? throw new ArgumentNullException(nameof(connectionSettings));

            // If connecting with the settings fails, _managementGroup stays null. Every later call
            // then connects again with these settings, and a failure there reaches its caller.
            try
            {
                _managementGroup = new ManagementGroup(connectionSettings);
            }
            catch (Exception)
            {
            }
        }

        #endregion

        #region Management Group

        /// <summary>
        /// Get management group
        /// </summary>
        /// <returns></returns>
        public Task<ManagementGroup> GetManagementGroupAsync()
        {
            // Returns the stored group without the null or reconnect check that the other methods
            // run. After a caught failure in the settings constructor, the task's result is null.
            return Task.FromResult(_managementGroup);
        }

        /// <summary>
        /// Synchronous twin of GetManagementGroupAsync with the same behavior: nothing is rebuilt
        /// or reconnected, so the caller may get null or a disconnected group.
        /// </summary>
        public ManagementGroup GetManagementGroup()
        {
            return _managementGroup;
        }

        /// <summary>
        /// Get management group name
        /// </summary>
        /// <returns></returns>
        public Task<string> GetManagementGroupNameAsync()
        {
            // This method is not async, so an exception from the rebuild or reconnect is thrown
            // directly from the call rather than stored in the returned task. The same holds for
            // every non-async method in this class.
            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            return Task.FromResult(_managementGroup.Name);
        }

        #endregion Management Group

        #region class

        /// <summary>
        /// Get Management Group Classes
        /// </summary>
        public Task<IEnumerable<ManagementPackClass>> GetClassesAsync()
        {
            // Each public call repeats this check: it rebuilds the group from the settings when it
            // is missing and reconnects a dropped session before using it.
            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            IEnumerable<ManagementPackClass> managementPackClasses = null;

            // The pattern '%' matches any name, so the query returns every class the group knows
            // rather than a filtered subset.
            managementPackClasses = _managementGroup.EntityTypes.GetClasses(new ManagementPackClassCriteria("Name LIKE '%'"));

            return Task.FromResult(managementPackClasses);
        }

        #endregion class

        #region resolution state

        /// <summary>
        /// Get all Alert and Monitor Resolution State 
        /// </summary>
        public Task<IEnumerable<MonitoringAlertResolutionState>> GetResolutionStatesAsync()
        {
            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            IEnumerable<MonitoringAlertResolutionState> resolutionStates = null;

            // No filter is applied, so every alert resolution state the group defines is returned.
            resolutionStates = _managementGroup.OperationalData.GetMonitoringAlertResolutionStates();

            return Task.FromResult(resolutionStates);
        }

        #endregion resolution state

        #region management pack rule

        /// <summary>
        /// Get Management Pack Rule by id
        /// </summary>
        public Task<ManagementPackRule> GetRuleAsync(String ruleId)
        {
            // Only null and empty text are rejected here. Other text that is not a GUID, such as
            // "abc" or " ", passes this check and makes Guid.Parse below throw FormatException.
            if (String.IsNullOrEmpty(ruleId))
                throw new ArgumentNullException("rule id");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            ManagementPackRule managementPackRule = null;

            managementPackRule = _managementGroup.Monitoring.GetRule(Guid.Parse(ruleId));

            return Task.FromResult(managementPackRule);
        }

        /// <summary>
        /// Get Rule by SQL Criteria
        /// </summary>
        /// <param name="criteria"></param>
        /// <returns></returns>
        public Task<IEnumerable<ManagementPackRule>> GetRulesByCriteriaAsync(string criteria)
        {
            // The caller supplies the whole criteria expression, and it is passed on unchanged
            // with no quote escaping. Literal values inside it must already have their single
            // quotes doubled, as in Name = 'a''b'.
            if (string.IsNullOrEmpty(criteria))
                throw new ArgumentNullException("criteria");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            IEnumerable<ManagementPackRule> managementPackRules = null;
            managementPackRules = _managementGroup.Monitoring.GetRules(new ManagementPackRuleCriteria(criteria));

            return Task.FromResult(managementPackRules);
        }

        #endregion management pack rule

        #region Monitoring Alert

        /// <summary>
        /// Get alert by id
        /// </summary>
        /// <param name="alertId"></param>
        /// <returns></returns>
        public Task<MonitoringAlert> GetMonitoringAlertByIdAsync(string alertId)
        {
            if (string.IsNullOrEmpty(alertId))
                throw new ArgumentNullException("alertId");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            // As with the other id lookups, non-GUID text gets past the empty check and fails in
            // Guid.Parse with FormatException.
            MonitoringAlert result = _managementGroup.OperationalData.GetMonitoringAlert(Guid.Parse(alertId));
            return Task.FromResult(result);
        }

        #endregion Monitoring Alert

        #region Monitoring Connector

        /// <summary>
        /// Add Monitoring Connector
        /// </summary>
        /// <param name="connectorInfo"></param>
        /// <returns></returns>
        public Task AddMonitoringConnectorAsync(ConnectorInfo connectorInfo, string connectorId)
        {
            // No argument is checked here. A null or non-GUID connectorId fails in Guid.Parse, and
            // connectorInfo is handed to Setup as it is.
            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            // Setup creates the connector under the parsed id, and Initialize is then called on
            // the returned object. Initialize needs the connector that Setup produced, so the two
            // calls cannot be swapped.
            MonitoringConnector connector = _managementGroup.ConnectorFramework.Setup(connectorInfo, Guid.Parse(connectorId));
            connector.Initialize();
            // Task.FromResult(0) yields an already completed Task. Awaiting it only confirms that
            // Setup and Initialize have already run.
            return Task.FromResult(0);
        }

        /// <summary>
        /// Get monitoring connector by id
        /// </summary>
        /// <param name="connectorId"></param>
        /// <returns></returns>
        public Task<MonitoringConnector> GetMonitoringConnectorAsync(string connectorId)
        {
            if (string.IsNullOrEmpty(connectorId))
                throw new ArgumentNullException("connectorId");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            // The connector is looked up by its parsed id on every call and nothing is cached.
            // This lookup and AddMonitoringConnectorAsync meet only through that id.
            return Task.FromResult(_managementGroup.ConnectorFramework.GetConnector(Guid.Parse(connectorId)));
        }

        /// <summary>
        /// Save Subscription
        /// </summary>
        /// <param name="subscription"></param>
        /// <returns></returns>
        public Task AddConnectorSubscriptionAsync(MonitoringConnectorSubscription subscription)
        {
            if (subscription == null)
                throw new ArgumentNullException("subscription");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            // The subscription is inserted as given, and the completed task is returned only after
            // the insert has run.
            _managementGroup.ConnectorFramework.InsertConnectorSubscription(subscription);
            return Task.FromResult(0);
        }

        /// <summary>
        /// Get all Monitoring Alerts
        /// </summary>
        /// <param name="connector"></param>
        /// <returns></returns>
        public Task<IEnumerable<ConnectorMonitoringAlert>> GetConnectorMonitoringAlerts(MonitoringConnector connector)
        {
            if (connector == null)
                throw new ArgumentNullException("connector");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            // The alerts come from the connector object passed in, not from _managementGroup, so
            // the check above only affects the shared group. AsEnumerable exposes the read-only
            // collection without copying it.
            ReadOnlyCollection<ConnectorMonitoringAlert> monitoringAlerts = connector.GetMonitoringAlerts();
            return Task.FromResult(monitoringAlerts.AsEnumerable());
        }

        /// <summary>
        /// Get connector monitoring alerts by connector id
        /// </summary>
        /// <param name="connectorId"></param>
        /// <returns></returns>
        public Task<IEnumerable<ConnectorMonitoringAlert>> GetConnectorMonitoringAlertsAsync(string connectorId)
        {
            if (string.IsNullOrEmpty(connectorId))
                throw new ArgumentNullException(nameof(connectorId));

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            // The connector is resolved from the id on the shared group and then asked for its
            // alerts. This is the id-based form of GetConnectorMonitoringAlerts.
            MonitoringConnector connector = _managementGroup.ConnectorFramework.GetConnector(Guid.Parse(connectorId));
            return Task.FromResult(connector.GetMonitoringAlerts().AsEnumerable());
        }

        /// <summary>
        /// Acknowledge connector monitoring alerts: mark them as received for that connector
        /// </summary>
        /// <param name="alerts"></param>
        /// <param name="connectorId"></param>
        /// <returns></returns>
        public Task AcknowledgeConnectorMonitoringAlertsAsync(ICollection<ConnectorMonitoringAlert> alerts, string connectorId)
        {
            // The collection is checked only for null, and its items go straight to the connector.
            if (alerts == null)
                throw new ArgumentNullException(nameof(alerts));
            if (string.IsNullOrEmpty(connectorId))
                throw new ArgumentNullException(nameof(connectorId));

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            // The connector is looked up again from the id rather than taken as an argument. The
            // id given here must name the connector the alerts were read for.
            MonitoringConnector connector = _managementGroup.ConnectorFramework.GetConnector(Guid.Parse(connectorId));
            connector.AcknowledgeMonitoringAlerts(alerts);
            return Task.FromResult(0);
        }

        /// <summary>
        /// Update Monitoring Alert
        /// </summary>
        /// <param name="alert"></param>
        /// <returns></returns>
        public async Task<IEnumerable<MonitoringAlertUpdateFailure>> UpdateMonitoringAlertAsync(MonitoringAlert alert, string comment, string connectorId = null)
        {
            // The alert is wrapped in a one-item list and passed to UpdateMonitoringAlertsAsync,
            // which repeats the connection check and performs the update. This method is async, so
            // even this null-check exception is stored in the returned task and surfaces when that
            // task is awaited.
            if (alert == null)
                throw new ArgumentNullException("alert");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            return await UpdateMonitoringAlertsAsync(new List<MonitoringAlert>() { alert }, comment, connectorId);
        }

        /// <summary>
        /// Update Monitoring Alert
        /// </summary>
        /// <param name="alerts"></param>
        /// <returns></returns>
        public Task<IEnumerable<MonitoringAlertUpdateFailure>> UpdateMonitoringAlertsAsync(IEnumerable<MonitoringAlert> alerts, string comment, string connectorId = null)
        {
            // Count() is used, so an empty sequence is rejected with ArgumentNullException just
            // like null. For a lazy sequence this is a first enumeration, and the ToList below may
            // enumerate it again.
            if (alerts == null || alerts.Count() == 0)
                throw new ArgumentNullException("alerts");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            // The update call takes an IList. A sequence that already is one, such as a List of
            // three alerts, is passed as is; anything else is copied once into a new list.
            IList<MonitoringAlert> alertList = alerts as IList<MonitoringAlert> ?? alerts.ToList();

            // A null or empty connectorId updates the alerts with the comment only. Otherwise the
            // connector found by the parsed id is passed along with the list and comment.
            if (string.IsNullOrEmpty(connectorId))
                return Task.FromResult(_managementGroup.OperationalData.UpdateMonitoringAlerts(alertList, comment).AsEnumerable());
            else
            {
                MonitoringConnector connector = _managementGroup.ConnectorFramework.GetConnector(Guid.Parse(connectorId));
                return Task.FromResult(_managementGroup.OperationalData.UpdateMonitoringAlerts(alertList, comment, connector).AsEnumerable());
            }
        }

        #endregion Monitoring Connector

        #region ManagementPack Monitor

        /// <summary>
        /// Get ManagementPack Monitor by id
        /// </summary>
        /// <param name="managementPackMonitorId">Monitor id</param>
        /// <returns></returns>
        public Task<ManagementPackMonitor> GetMonitor(string managementPackMonitorId)
        {
            if (string.IsNullOrEmpty(managementPackMonitorId))
                throw new ArgumentNullException("Monitor id");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            ManagementPackMonitor monitor = null;


            monitor = _managementGroup.Monitoring.GetMonitor(Guid.Parse(managementPackMonitorId));

            return Task.FromResult(monitor);
        }

        /// <summary>
        /// Get monitors by target class id
        /// </summary>
        /// <param name="classId"></param>
        /// <returns></returns>
        public async Task<IEnumerable<ManagementPackMonitor>> GetMonitorsByClassId(string classId)
        {
            if (string.IsNullOrEmpty(classId))
                throw new ArgumentNullException("classId");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            // The class id is escaped and placed in a quoted literal; for example, a'b gives
            // TargetMonitoringClassId == 'a''b'. This id is not run through Guid.Parse. The second
            // condition keeps only monitors that have an AlertOnState value.
            return await GetMonitorsByCriteria(new ManagementPackMonitorCriteria("TargetMonitoringClassId == '" + EscapeCriteriaValue(classId) + "' AND AlertOnState IS NOT NULL"));
        }

        /// <summary>
        /// Get Monitor By Criteria
        /// </summary>
        /// <param name="criteria"></param>
        /// <returns></returns>
        private Task<IEnumerable<ManagementPackMonitor>> GetMonitorsByCriteria(ManagementPackMonitorCriteria criteria)
        {
            if (criteria == null)
                throw new ArgumentNullException("criteria");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            IEnumerable<ManagementPackMonitor> monitors = null;
            // The criteria object is used as given, and every monitor matching it is returned.
            monitors = _managementGroup.Monitoring.GetMonitors(criteria);

            return Task.FromResult(monitors);
        }

        #endregion ManagementPack Monitor

        #region MonitoringObject

        /// <summary>
        /// Get monitoring object relationships
        /// </summary>
        /// <param name="monitoringObject"></param>
        /// <param name="depth"></param>
        /// <returns></returns>
        public Task<IEnumerable<MonitoringObject>> GetMonitoringObjectChildren(MonitoringObject monitoringObject, TraversalDepth depth)
        {
            if (monitoringObject == null)
                throw new ArgumentNullException("monitoringObject");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            IEnumerable<MonitoringObject> monitoringObjects = null;
            // Related objects are read from the monitoring object passed in, not through the
            // shared group. The depth argument chooses between direct children (OneLevel) and the
            // whole subtree below the object (Recursive).
            monitoringObjects = monitoringObject.GetRelatedMonitoringObjects(depth);

            return Task.FromResult(monitoringObjects);
        }

        /// <summary>
        /// Get monitoring object
        /// </summary>
        /// <param name="className"></param>
        /// <returns></returns>
        public async Task<IEnumerable<MonitoringObject>> GetMonitoringObjectsByClassName(string className = "System.Entity")
        {
            if (string.IsNullOrEmpty(className))
                throw new ArgumentNullException("className");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            // With the default name System.Entity, the lookup builds Name = 'System.Entity'. If no
            // class has that exact name, the result is null and GetMonitoringObjects throws
            // ArgumentNullException, which this async method stores in its task.
            ManagementPackClass managementPackClass = await GetClassByNameAsync(className);

            return await GetMonitoringObjects(managementPackClass);
        }

        /// <summary>
        /// Get monitoring object by Class id
        /// </summary>
        /// <param name="classId"></param>
        /// <returns></returns>
        public async Task<IEnumerable<MonitoringObject>> GetMonitoringObjectsByClassId(string classId)
        {
            if (string.IsNullOrEmpty(classId))
                throw new ArgumentNullException("classId");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            // Unlike the name path, the id here goes through Guid.Parse. A non-GUID classId throws
            // FormatException, which surfaces through the returned task.
            ManagementPackClass managementPackClass = _managementGroup.EntityTypes.GetClass(Guid.Parse(classId));

            return await GetMonitoringObjects(managementPackClass);
        }
        
        /// <summary>
        /// base process to get monitoring objects
        /// </summary>
        /// <param name="managementPackClass"></param>
        /// <returns></returns>
        private Task<IEnumerable<MonitoringObject>> GetMonitoringObjects(ManagementPackClass managementPackClass)
        {
            if (managementPackClass == null)
                throw new ArgumentNullException("management pack class");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            IEnumerable<MonitoringObject> monitoringObjects = null;
            // DisplayName LIKE '%' matches any display name, so this reads the objects of the
            // given class without further narrowing, using default query options.
            monitoringObjects = _managementGroup.EntityObjects.GetObjectReader<MonitoringObject>(new MonitoringObjectCriteria("DisplayName LIKE '%'", managementPackClass), ObjectQueryOptions.Default);

            return Task.FromResult(monitoringObjects);
        }

        /// <summary>
        /// Get monitoring object by id
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        public Task<MonitoringObject> GetMonitoringObject(String id)
        {
            if (String.IsNullOrEmpty(id))
                throw new ArgumentNullException("id");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            MonitoringObject monitoringObject = null;
            monitoringObject = _managementGroup.EntityObjects.GetObject<MonitoringObject>(Guid.Parse(id), ObjectQueryOptions.Default);

            return Task.FromResult(monitoringObject);
        }
        
        /// <summary>
        /// Search by name and description on atrributes
        /// </summary>
        /// <param name="searchValue"></param>
        /// <returns></returns>
        public Task<IEnumerable<Object>> SearchMonitorsAndRules(string searchValue)
        {
            // searchValue is not checked. EscapeCriteriaValue(null) returns null and concatenating
            // null adds nothing, so a null search builds LIKE '%%' and matches every named monitor
            // and rule.
            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            List<Object> managementPackList = null;
            managementPackList = new List<Object>();

            string escapedValue = EscapeCriteriaValue(searchValue);

            // For example, searchValue SQL gives DisplayName LIKE '%SQL%' OR Name LIKE '%SQL%'.
            // Monitors are matched on display name and name only, while the rule criteria below
            // also search Description.
            ManagementPackMonitorCriteria managementPackMonitorCriteria = new ManagementPackMonitorCriteria("DisplayName LIKE '%" + escapedValue + "%' OR Name LIKE '%" + escapedValue + "%'");
            ManagementPackRuleCriteria managementPackRuleCriteria = new ManagementPackRuleCriteria("DisplayName LIKE '%" + escapedValue + "%' OR Name LIKE '%" + escapedValue + "%' OR Description LIKE '%" + escapedValue + "%'");

            IList<ManagementPackMonitor> monitors = _managementGroup.Monitoring.GetMonitors(managementPackMonitorCriteria);
            IList<ManagementPackRule> rules = _managementGroup.Monitoring.GetRules(managementPackRuleCriteria);

            // Monitors are added before rules, so all matched monitors come first in the combined
            // list. Items are typed as Object, so callers must test each item's type.
            managementPackList.AddRange(monitors);
            managementPackList.AddRange(rules);

            return Task.FromResult(managementPackList.AsEnumerable());
        }

        #endregion MonitoringObject

        #region relationship

        /// <summary>
        /// Get monitoring objects by criteria using String.
        /// String criteria use the class name, we will provide the class name target
        /// e.g. criteria = IsManaged = 0 AND LastModified &lt; XXXX (IsManaged and LastModified are attributes of the ObjectType)
        /// </summary>
        /// <param name="criteria">SQL Select criteria</param>
        /// <param name="classname">Class name from monitoring objects</param>
        /// <returns></returns>
        public IEnumerable<MonitoringObject> GetMonitoringObjectsByCriteria(string criteria, string classname)
        {
            // This overload returns the reader directly rather than a Task. A null or empty
            // classname makes GetClassByName throw ArgumentNullException before any query runs.
            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            // The class is resolved by exact name and becomes the criteria's target class. If no
            // class matches, that null goes into MonitoringObjectCriteria, and the criteria string
            // itself is passed through unescaped.
            ManagementPackClass targetClass = GetClassByName(classname);

            /*
             * String criteria use the class name, we will provide the class name target
             * SQL criteria = IsManaged = 0 AND LastModified &lt; XXXX (IsManaged and LastModified are attributes of the ObjectType)
             */
            MonitoringObjectCriteria monObjCriteria = new MonitoringObjectCriteria(criteria, targetClass);
            return _managementGroup.EntityObjects.GetObjectReader<MonitoringObject>(monObjCriteria, ObjectQueryOptions.Default);
        }

        /// <summary>
        /// Monitoring objects criteria using SQL Statement
        /// </summary>
        /// <param name="criteria">SQL Select criteria</param>
        /// <returns></returns>
        public IEnumerable<MonitoringObject> GetMonitoringObjectsByCriteria(MonitoringObjectCriteria criteria)
        {
            // The caller builds the criteria, including its target class; this overload only
            // ensures the connection and runs the query.
            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            /*
             * SQL criteria = IsManaged = 0 AND LastModified &lt; XXXX (IsManaged and LastModified are attributes of the ObjectType)
             */
            return _managementGroup.EntityObjects.GetObjectReader<MonitoringObject>(criteria, ObjectQueryOptions.Default);
        }
        #endregion relationship

        #region management pack object type

        /// <summary>
        /// Get Management Pack Object Type
        /// </summary>
        /// <param name="classname"></param>
        /// <returns></returns>
        public Task<ManagementPackClass> GetClassByNameAsync(string classname)
        {
            if (String.IsNullOrEmpty(classname))
                throw new ArgumentNullException("Classname");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            ManagementPackClass targetClass = null;
            // This matches on exact name rather than LIKE, and the value is escaped, so a'b
            // becomes Name = 'a''b'. FirstOrDefault yields null when no class matches, so callers
            // must handle a null result.
            targetClass = _managementGroup.EntityTypes.GetClasses(new ManagementPackClassCriteria("Name = '" + EscapeCriteriaValue(classname) + "'")).FirstOrDefault();
            return Task.FromResult(targetClass);
        }

        /// <summary>
        /// Get management pack object type by name
        /// </summary>
        /// <param name="className"></param>
        /// <returns></returns>
        public ManagementPackClass GetClassByName(string className)
        {
            // Synchronous twin of GetClassByNameAsync with the same criteria and the same null
            // result when nothing matches. GetMonitoringObjectsByCriteria uses this form.
            if (String.IsNullOrEmpty(className))
                throw new ArgumentNullException("Class name");

            if (_managementGroup == null)
                _managementGroup = new ManagementGroup(_managementGroupConnectionSettings);
            if (!_managementGroup.IsConnected)
                _managementGroup.Reconnect();

            return _managementGroup.EntityTypes.GetClasses(new ManagementPackClassCriteria("Name = '" + EscapeCriteriaValue(className) + "'")).FirstOrDefault();
        }

        #endregion management pack object type

        /// <summary>
        /// Escape a value placed inside a quoted criteria literal
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        private static string EscapeCriteriaValue(string value)
        {
            // Doubling each single quote keeps a value inside its quoted literal, so a'b becomes
            // a''b. Only single quotes change, so a % in the value still acts as a LIKE wildcard.
            // A null value comes back as null.
            return value == null ? null : value.Replace("'", "''");
        }
    }
}
