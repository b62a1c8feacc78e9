/*
 * Fills a management group in memory with a host class, two objects of it, a rule, a monitor and
 * an alert. It then reads the group name, the objects and the matching rules and monitors back
 * through a service built for the same server name. A connector is registered and subscribed,
 * receives the alert, closes it with a comment and acknowledges it, and the final query shows how
 * many alerts are still pending. Last, a dictionary of mixed values becomes property bags printed
 * as XML.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using EvteTo.MP.RestBase.Shared.Helpers;
using EvteTo.MP.RestBase.Shared.Services;
using Microsoft.EnterpriseManagement;
using Microsoft.EnterpriseManagement.Configuration;
using Microsoft.EnterpriseManagement.ConnectorFramework;
using Microsoft.EnterpriseManagement.Monitoring;

namespace SharedExample
{
    /// <summary>
    /// Fills an in-memory management group (the SDK stand-in), reads it through ScomService, lets a
    /// connector receive and close an alert, and prints the XML of a property bag made by ModuleHelpers.
    /// </summary>
    internal static class Program
    {
        private static void Main()
        {
            var group = new ManagementGroup("localhost") { Name = "ExampleGroup" };
            var hostClass = new ManagementPackClass("EvteTo.HostSystem", "ESX host");
            group.EntityTypes.Classes.Add(hostClass);
            group.EntityObjects.Objects.Add(new MonitoringObject(hostClass, "esx01.lab"));
            group.EntityObjects.Objects.Add(new MonitoringObject(hostClass, "esx02.lab"));
            group.Monitoring.Rules.Add(new ManagementPackRule("EvteTo.HostSystem.CpuUsage", "Host CPU usage", "collects the CPU usage of hosts"));
            group.Monitoring.Monitors.Add(new ManagementPackMonitor("EvteTo.HostSystem.ConnectionState", hostClass, "Error", "Host connection state"));
            group.OperationalData.Alerts.Add(new MonitoringAlert("Host esx02.lab is not responding"));

            IScomService service = new ScomService("localhost");
            Console.WriteLine("management group: {0}", service.GetManagementGroupNameAsync().Result);
            foreach (MonitoringObject host in service.GetMonitoringObjectsByClassName("EvteTo.HostSystem").Result)
                Console.WriteLine("  {0} object: {1}", hostClass.DisplayName, host.DisplayName);
            // SearchMonitorsAndRules is called on the concrete ScomService type, and each hit that
            // is not a ManagementPackRule is cast to ManagementPackMonitor.
            foreach (object found in ((ScomService)service).SearchMonitorsAndRules("HostSystem").Result)
                Console.WriteLine("  found {0}: {1}", found.GetType().Name, found is ManagementPackRule rule ? rule.DisplayName : ((ManagementPackMonitor)found).DisplayName);

            // The id travels as a string, and Guid.Parse turns it back for the subscription; the
            // ToString output of a Guid always parses.
            string connectorId = Guid.NewGuid().ToString();
            service.AddMonitoringConnectorAsync(new ConnectorInfo { Name = "EvteTo.Connector" }, connectorId).Wait();
            service.AddConnectorSubscriptionAsync(new MonitoringConnectorSubscription { MonitoringConnectorId = Guid.Parse(connectorId), Criteria = "ResolutionState = 0" }).Wait();
            // ToList keeps the received alerts as one list, so the state set below is on the same
            // objects sent back in the update and the acknowledgement.
            var alerts = service.GetConnectorMonitoringAlertsAsync(connectorId).Result.ToList();
            foreach (ConnectorMonitoringAlert alert in alerts)
            {
                Console.WriteLine("  connector received: {0}", alert.Name);
                alert.ResolutionState = 255;
            }
            service.UpdateMonitoringAlertsAsync(alerts, "closed by the example", connectorId).Wait();
            service.AcknowledgeConnectorMonitoringAlertsAsync(alerts, connectorId).Wait();
            // Index 0 is the only alert added above.
            MonitoringAlert saved = group.OperationalData.Alerts[0];
            Console.WriteLine("  alert now: state {0}, by {1}, comment '{2}'; still pending: {3}",
                saved.ResolutionState, saved.LastModifiedBy, saved.Comments.Last(), service.GetConnectorMonitoringAlertsAsync(connectorId).Result.Count());

            // Values of string, int and bool types go into one bag dictionary.
            var bags = ModuleHelpers.ToPropertyBagDataItemCollection(new Dictionary<string, object> { { "Name", "esx01.lab" }, { "SocketCount", 2 }, { "Connected", true } });
            Console.WriteLine("property bag XML:");
            Console.Write(ModuleHelpers.GetOutpuXmlFromPb(bags.ToArray()));
        }
    }
}
