// Stands in for the Operations Manager SDK's monitoring types: monitoring objects and their criteria,
// alerts, alert resolution states and alert update failures, held by the in-memory management group.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using Microsoft.EnterpriseManagement.Common;
using Microsoft.EnterpriseManagement.Configuration;

namespace Microsoft.EnterpriseManagement.Monitoring
{
    /// <summary>An instance of a class; Children are the objects it contains.</summary>
    public class MonitoringObject
    {
        public MonitoringObject(ManagementPackClass managementPackClass, string name, string displayName = null)
        {
            ClassId = managementPackClass?.Id ?? throw new ArgumentNullException(nameof(managementPackClass));
            Name = name;
            DisplayName = displayName ?? name;
        }

        public Guid Id { get; set; } = Guid.NewGuid();
        public string Name { get; set; }
        public string DisplayName { get; set; }
        public Guid ClassId { get; set; }
        public List<MonitoringObject> Children { get; } = new List<MonitoringObject>();

        public ReadOnlyCollection<MonitoringObject> GetRelatedMonitoringObjects(TraversalDepth depth)
        {
            var result = new List<MonitoringObject>();
            foreach (MonitoringObject child in Children)
            {
                result.Add(child);
                if (depth == TraversalDepth.Recursive)
                    result.AddRange(child.GetRelatedMonitoringObjects(depth));
            }
            return result.AsReadOnly();
        }
    }

    /// <summary>Objects of one class that match a criteria over their properties.</summary>
    public class MonitoringObjectCriteria : QueryCriteria<MonitoringObject>
    {
        private readonly Guid _classId;

        public MonitoringObjectCriteria(string criteria, ManagementPackClass managementPackClass) : base(criteria)
        {
            _classId = managementPackClass?.Id ?? throw new ArgumentNullException(nameof(managementPackClass));
        }

        internal override bool Matches(MonitoringObject item) => item.ClassId == _classId && base.Matches(item);
    }

    /// <summary>An alert; ConnectorId, LastModifiedBy and Comments are set when it is updated.</summary>
    public class MonitoringAlert
    {
        public MonitoringAlert(string name)
        {
            Name = name;
        }

        internal MonitoringAlert(MonitoringAlert alert)
        {
            Id = alert.Id;
            CopyFrom(alert);
            Comments.AddRange(alert.Comments);
        }

        public Guid Id { get; set; } = Guid.NewGuid();
        public string Name { get; set; }
        public byte ResolutionState { get; set; }
        public Guid? ConnectorId { get; internal set; }
        public string LastModifiedBy { get; internal set; }
        public List<string> Comments { get; } = new List<string>();

        internal void CopyFrom(MonitoringAlert alert)
        {
            Name = alert.Name;
            ResolutionState = alert.ResolutionState;
            ConnectorId = alert.ConnectorId;
            LastModifiedBy = alert.LastModifiedBy;
        }
    }

    /// <summary>A resolution state of alerts (0 new, 255 closed, others defined by the group).</summary>
    public class MonitoringAlertResolutionState
    {
        public MonitoringAlertResolutionState(byte resolutionState, string name)
        {
            ResolutionState = resolutionState;
            Name = name;
        }

        public byte ResolutionState { get; set; }
        public string Name { get; set; }
    }

    /// <summary>An alert that an update could not save.</summary>
    public class MonitoringAlertUpdateFailure
    {
        public MonitoringAlertUpdateFailure(MonitoringAlert alert)
        {
            Alert = alert;
        }

        public MonitoringAlert Alert { get; }
    }
}
