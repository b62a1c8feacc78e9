/*
 * Runs ScomService against a ManagementGroup built in the test constructor, which the service
 * reaches through a unique server name. The tests cover reads of classes, rules, monitors, objects
 * and resolution states, a first connection made after its settings change, the connector alert
 * workflow, and the exceptions for empty or unknown ids. xUnit makes a new instance for each test,
 * so each test gets its own group, server name and alert and may change them.
 */
using System;
using System.Linq;
using EvteTo.MP.RestBase.Shared.Services;
using Microsoft.EnterpriseManagement;
using Microsoft.EnterpriseManagement.Common;
using Microsoft.EnterpriseManagement.Configuration;
using Microsoft.EnterpriseManagement.ConnectorFramework;
using Microsoft.EnterpriseManagement.Monitoring;
using Xunit;

namespace EvteTo.Tests.Shared
{
    public class ScomServiceTests
    {
        /// <summary>
        /// A new GUID per instance keeps the groups of different tests apart.
        /// </summary>
        private readonly string _server = "ms-" + Guid.NewGuid().ToString("N");
        private readonly ManagementGroup _group;
        private readonly ManagementPackClass _hostClass = new ManagementPackClass("EvteTo.Host", "Host");
        private readonly MonitoringObject _host;
        private readonly MonitoringAlert _alert = new MonitoringAlert("Host down");

        public ScomServiceTests()
        {
            _group = new ManagementGroup(_server) { Name = "TestGroup" };
            _host = new MonitoringObject(_hostClass, "esx01");
            // The host has a child nic0 with its own child port0, so one level down finds 1 child
            // and a recursive walk finds 2.
            _host.Children.Add(new MonitoringObject(_hostClass, "nic0") { Children = { new MonitoringObject(_hostClass, "port0") } });
            // The second class name contains a quote, which the by-name lookup must handle.
            _group.EntityTypes.Classes.AddRange(new[] { _hostClass, new ManagementPackClass("O'Brien.Class") });
            _group.EntityObjects.Objects.Add(_host);
            _group.Monitoring.Rules.AddRange(new[] { new ManagementPackRule("EvteTo.Host.Cpu", "CPU usage", "collects cpu"), new ManagementPackRule("Other.Rule", "Disk", "disk space") });
            _group.Monitoring.Monitors.AddRange(new[] { new ManagementPackMonitor("EvteTo.Host.State", _hostClass, "Error"), new ManagementPackMonitor("EvteTo.Host.Quiet", _hostClass) });
            _group.OperationalData.Alerts.Add(_alert);
            // Resolution state 255 is named Closed; the alert updates below move the alert into
            // it.
            _group.OperationalData.ResolutionStates.Add(new MonitoringAlertResolutionState(255, "Closed"));
        }

        [Fact]
        public void Reads_classes_rules_monitors_and_objects_of_the_group()
        {
            var service = new ScomService(new ManagementGroupConnectionSettings(_server));
            Assert.Equal("TestGroup", service.GetManagementGroupNameAsync().Result);
            Assert.Equal(2, service.GetClassesAsync().Result.Count());
            Assert.Same(_hostClass, service.GetClassByNameAsync("EvteTo.Host").Result);
            Assert.Equal("O'Brien.Class", service.GetClassByName("O'Brien.Class").Name);
            Assert.Null(service.GetClassByName("Missing"));
            Assert.Equal("Closed", service.GetResolutionStatesAsync().Result.Single().Name);

            // CPU matches the first rule's display name and 'disk space' matches the second rule's
            // description, so the OR criteria return both rules.
            var rules = service.GetRulesByCriteriaAsync("DisplayName LIKE '%CPU%' OR Description = 'disk space'").Result.ToList();
            Assert.Equal(2, rules.Count);
            Assert.Same(rules[0], service.GetRuleAsync(rules[0].Id.ToString()).Result);
            // Both monitors target the host class, yet only EvteTo.Host.State is returned.
            Assert.Equal("EvteTo.Host.State", service.GetMonitorsByClassId(_hostClass.Id.ToString()).Result.Single().Name);
            // The search returns plain objects, so each result is cast to rule or monitor before
            // its Name is read.
            Assert.Equal(new[] { "EvteTo.Host.State", "EvteTo.Host.Cpu" }, service.SearchMonitorsAndRules("Host.S").Result.Concat(service.SearchMonitorsAndRules("cpu").Result)
                .Select(o => o is ManagementPackRule r ? r.Name : ((ManagementPackMonitor)o).Name));

            Assert.Same(_host, service.GetMonitoringObjectsByClassName("EvteTo.Host").Result.Single());
            Assert.Same(_host, service.GetMonitoringObjectsByClassId(_hostClass.Id.ToString()).Result.Single());
            Assert.Same(_host, service.GetMonitoringObjectsByCriteria("Name = 'esx01'", "EvteTo.Host").Single());
            // nic0 exists only as a child of the host, and this criteria query does not reach it.
            Assert.Empty(service.GetMonitoringObjectsByCriteria(new MonitoringObjectCriteria("Name LIKE 'nic%'", _hostClass)));
            Assert.Same(_host, service.GetMonitoringObject(_host.Id.ToString()).Result);
            // OneLevel gives nic0 alone; Recursive adds port0.
            Assert.Single(service.GetMonitoringObjectChildren(_host, TraversalDepth.OneLevel).Result);
            Assert.Equal(2, service.GetMonitoringObjectChildren(_host, TraversalDepth.Recursive).Result.Count());
        }

        [Fact]
        public void A_failed_first_connect_is_tried_again_with_the_same_settings()
        {
            // The service is created while the settings name no server. Setting ServerName
            // afterwards on the same object is enough for the first call to succeed, so the
            // connection is built from the shared settings when calls are made.
            var settings = new ManagementGroupConnectionSettings(null);
            var service = new ScomService(settings);
            settings.ServerName = _server;
            Assert.Equal("TestGroup", service.GetManagementGroupNameAsync().Result);
            Assert.Equal(2, service.GetClassesAsync().Result.Count());
        }

        [Fact]
        public void Connector_receives_acknowledges_and_updates_alerts()
        {
            var service = new ScomService(_server);
            string connectorId = Guid.NewGuid().ToString();
            // The connector is added under an id chosen by the caller and is then fetched by that
            // same string.
            service.AddMonitoringConnectorAsync(new ConnectorInfo { Name = "EvteTo.Connector" }, connectorId).Wait();
            MonitoringConnector connector = service.GetMonitoringConnectorAsync(connectorId).Result;
            Assert.True(connector.Initialized);
            // The subscription matches alerts in resolution state 0, the state the group's alert
            // starts in.
            service.AddConnectorSubscriptionAsync(new MonitoringConnectorSubscription { MonitoringConnectorId = connector.Id, Criteria = "ResolutionState = 0" }).Wait();

            ConnectorMonitoringAlert received = service.GetConnectorMonitoringAlertsAsync(connectorId).Result.Single();
            Assert.Equal(_alert.Id, service.GetConnectorMonitoringAlerts(connector).Result.Single().Id);
            received.ResolutionState = 255;
            // An empty result means no failures. The new state, the connector id and the comment
            // are all written onto the group's own alert instance.
            Assert.Empty(service.UpdateMonitoringAlertAsync(received, "closed by connector", connectorId).Result);
            Assert.Equal(255, _alert.ResolutionState);
            Assert.Equal(connector.Id, _alert.ConnectorId);
            Assert.Equal("closed by connector", _alert.Comments.Single());

            // The state is reset to 0 so the alert matches the subscription again. The empty read
            // after acknowledging therefore comes from the acknowledgement, not from the filter.
            _alert.ResolutionState = 0;
            service.AcknowledgeConnectorMonitoringAlertsAsync(new[] { received }, connectorId).Wait();
            Assert.Empty(service.GetConnectorMonitoringAlertsAsync(connectorId).Result);

            MonitoringAlert alert = service.GetMonitoringAlertByIdAsync(_alert.Id.ToString()).Result;
            alert.ResolutionState = 255;
            var unknown = new MonitoringAlert("not in the group");
            // The alert unknown to the group comes back as the only failure entry, while the known
            // alert is updated and its LastModifiedBy set to the group's Name.
            Assert.Same(unknown, service.UpdateMonitoringAlertsAsync(new[] { alert, unknown }, "owned").Result.Single().Alert);
            Assert.Equal(255, _alert.ResolutionState);
            Assert.Equal("TestGroup", _alert.LastModifiedBy);
        }

        [Fact]
        public void Empty_or_unknown_ids_take_the_error_paths()
        {
            var service = new ScomService(_server);
            // GetAwaiter().GetResult() rethrows the task's own exception, where .Result or Wait
            // would wrap it in an AggregateException.
            Assert.Throws<ArgumentNullException>(() => { service.GetRuleAsync("").GetAwaiter().GetResult(); });
            Assert.Throws<ArgumentNullException>(() => { service.UpdateMonitoringAlertsAsync(new MonitoringAlert[0], "x").GetAwaiter().GetResult(); });
            // An id that is not a GUID fails with FormatException, not ArgumentNullException.
            Assert.Throws<FormatException>(() => { service.GetMonitoringAlertByIdAsync("not-a-guid").GetAwaiter().GetResult(); });
            Assert.Throws<ArgumentNullException>(() => { service.GetMonitoringObjectsByClassName("Missing").GetAwaiter().GetResult(); });
        }
    }
}
