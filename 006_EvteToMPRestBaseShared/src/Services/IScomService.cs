using System.Collections.Generic;
using System.Threading.Tasks;
using Microsoft.EnterpriseManagement;
using Microsoft.EnterpriseManagement.ConnectorFramework;
using Microsoft.EnterpriseManagement.Configuration;
using Microsoft.EnterpriseManagement.Monitoring;

namespace EvteTo.MP.RestBase.Shared.Services
{
    /// <summary>
    /// Service contract over an Operations Manager management group for reading classes, rules,
    /// objects and alert resolution states. It also registers connectors and their subscriptions
    /// and fetches, acknowledges and updates connector alerts. Several reads come in sync and async
    /// pairs, so implementations should keep both forms returning the same result. Ids such as
    /// rule, alert and connector ids are passed as strings rather than Guid, so implementations
    /// parse them and decide what an unparseable value does. Connector alerts are meant to be
    /// fetched by connector id and then acknowledged with the same id, so they are marked as
    /// received for that connector. The update methods return failures as a collection instead of
    /// throwing per alert, so callers must inspect the result. When connectorId is left null, the
    /// update is made without naming a connector.
    /// </summary>
    public interface IScomService
    {
        #region Management Pack

        /// <summary>
        /// This method returns the Management Group asynchronously.
        /// </summary>
        Task<ManagementGroup> GetManagementGroupAsync();

        /// <summary>
        /// This method returns the Management Group synchronously.
        /// </summary>
        ManagementGroup GetManagementGroup();

        /// <summary>
        /// This method returns the Management Group Name asynchronously.
        /// </summary>
        Task<string> GetManagementGroupNameAsync();

        /// <summary>
        /// This method returns the ManagementPackClass by given class name.
        /// </summary>
        Task<ManagementPackClass> GetClassByNameAsync(string className);

        /// <summary>
        /// This method returns the ManagementPackClass by given class name.
        /// </summary>
        ManagementPackClass GetClassByName(string className);

        /// <summary>
        /// This method returns all classes asynchronously.
        /// </summary>
        Task<IEnumerable<ManagementPackClass>> GetClassesAsync();

        /// <summary>
        /// This method returns a collection of resolution states.
        /// </summary>
        Task<IEnumerable<MonitoringAlertResolutionState>> GetResolutionStatesAsync();

        /// <summary>
        /// This method returns rule by given rule id.
        /// </summary>
        Task<ManagementPackRule> GetRuleAsync(string ruleId);

        /// <summary>
        /// This method returns rules list by given criteria.
        /// </summary>
        Task<IEnumerable<ManagementPackRule>> GetRulesByCriteriaAsync(string criteria);

        /// <summary>
        /// This method get monitoring alert by alert id.
        /// </summary>
        Task<MonitoringAlert> GetMonitoringAlertByIdAsync(string alertId);

        /// <summary>
        /// This method add connector information,
        /// </summary>
        Task AddMonitoringConnectorAsync(ConnectorInfo connectorInfo, string connectorId);

        /// <summary>
        /// This method get monitoring connector information
        /// </summary>
        Task<MonitoringConnector> GetMonitoringConnectorAsync(string connectorId);

        /// <summary>
        /// This method get monitoring object list by criteria
        /// </summary>
        IEnumerable<MonitoringObject> GetMonitoringObjectsByCriteria(string criteria, string classname);

        /// <summary>
        /// Gets the monitoring objects by criteria.
        /// </summary>
        IEnumerable<MonitoringObject> GetMonitoringObjectsByCriteria(MonitoringObjectCriteria criteria);

        /// <summary>
        /// Gets the monitoring objects contained in a class by class name.
        /// </summary>
        Task<IEnumerable<MonitoringObject>> GetMonitoringObjectsByClassName(string className);

        /// <summary>
        /// This method add monitoring connector subscription info
        /// </summary>
        Task AddConnectorSubscriptionAsync(MonitoringConnectorSubscription subscription);

        /// <summary>
        /// This method get alerts by connector id
        /// </summary>
        Task<IEnumerable<ConnectorMonitoringAlert>> GetConnectorMonitoringAlertsAsync(string connectorId);

        /// <summary>
        /// This methods marks selected collection of alerts as received
        /// </summary>
        Task AcknowledgeConnectorMonitoringAlertsAsync(ICollection<ConnectorMonitoringAlert> alerts, string connectorId);

        /// <summary>
        /// This method updates a monitoring alert.
        /// </summary>
        Task<IEnumerable<MonitoringAlertUpdateFailure>> UpdateMonitoringAlertAsync(MonitoringAlert alert, string comment, string connectorId = null);

        /// <summary>
        /// This method updates a list of monitoring alerts.
        /// </summary>
        Task<IEnumerable<MonitoringAlertUpdateFailure>> UpdateMonitoringAlertsAsync(IEnumerable<MonitoringAlert> alerts, string comments, string connectorId = null);

        #endregion Management Pack
    }
}
