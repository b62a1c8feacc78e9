// Stands in for the Operations Manager SDK's management pack elements (classes, rules, monitors) and
// their criteria, as held by the in-memory management group of ManagementGroup.cs.
using System;
using Microsoft.EnterpriseManagement.Common;

namespace Microsoft.EnterpriseManagement.Configuration
{
    /// <summary>A class (type) of monitoring objects.</summary>
    public class ManagementPackClass
    {
        public ManagementPackClass(string name, string displayName = null)
        {
            Name = name;
            DisplayName = displayName ?? name;
        }

        public Guid Id { get; set; } = Guid.NewGuid();
        public string Name { get; set; }
        public string DisplayName { get; set; }
    }

    /// <summary>A rule of a management pack.</summary>
    public class ManagementPackRule
    {
        public ManagementPackRule(string name, string displayName = null, string description = null)
        {
            Name = name;
            DisplayName = displayName ?? name;
            Description = description;
        }

        public Guid Id { get; set; } = Guid.NewGuid();
        public string Name { get; set; }
        public string DisplayName { get; set; }
        public string Description { get; set; }
    }

    /// <summary>A monitor of a management pack, targeting one class; AlertOnState is null when it raises no alert.</summary>
    public class ManagementPackMonitor
    {
        public ManagementPackMonitor(string name, ManagementPackClass target, string alertOnState = null, string displayName = null)
        {
            Name = name;
            DisplayName = displayName ?? name;
            TargetMonitoringClassId = target?.Id ?? Guid.Empty;
            AlertOnState = alertOnState;
        }

        public Guid Id { get; set; } = Guid.NewGuid();
        public string Name { get; set; }
        public string DisplayName { get; set; }
        public Guid TargetMonitoringClassId { get; set; }
        public string AlertOnState { get; set; }
    }

    public class ManagementPackClassCriteria : QueryCriteria<ManagementPackClass>
    {
        public ManagementPackClassCriteria(string criteria) : base(criteria) { }
    }

    public class ManagementPackRuleCriteria : QueryCriteria<ManagementPackRule>
    {
        public ManagementPackRuleCriteria(string criteria) : base(criteria) { }
    }

    public class ManagementPackMonitorCriteria : QueryCriteria<ManagementPackMonitor>
    {
        public ManagementPackMonitorCriteria(string criteria) : base(criteria) { }
    }
}
