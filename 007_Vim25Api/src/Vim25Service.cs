namespace Vim25Api {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.ServiceModel;
    

    
    [System.ServiceModel.MessageContractAttribute(WrapperName="QueryServiceList", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class QueryServiceListRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        public string serviceName;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=2)]
        [System.Xml.Serialization.XmlElementAttribute("location")]
        public string[] location;
        
        public QueryServiceListRequest() {
        }
        
        public QueryServiceListRequest(Vim25Api.ManagedObjectReference _this, string serviceName, string[] location) {
            this._this = _this;
            this.serviceName = serviceName;
            this.location = location;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="QueryServiceListResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class QueryServiceListResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.ServiceManagerServiceInfo[] returnval;
        
        public QueryServiceListResponse() {
        }
        
        public QueryServiceListResponse(Vim25Api.ServiceManagerServiceInfo[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="TerminateSession", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class TerminateSessionRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute("sessionId")]
        public string[] sessionId;
        
        public TerminateSessionRequest() {
        }
        
        public TerminateSessionRequest(Vim25Api.ManagedObjectReference _this, string[] sessionId) {
            this._this = _this;
            this.sessionId = sessionId;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="TerminateSessionResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class TerminateSessionResponse {
        
        public TerminateSessionResponse() {
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="ExecuteSimpleCommand", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class ExecuteSimpleCommandRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute("arguments")]
        public string[] arguments;
        
        public ExecuteSimpleCommandRequest() {
        }
        
        public ExecuteSimpleCommandRequest(Vim25Api.ManagedObjectReference _this, string[] arguments) {
            this._this = _this;
            this.arguments = arguments;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="ExecuteSimpleCommandResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class ExecuteSimpleCommandResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public string returnval;
        
        public ExecuteSimpleCommandResponse() {
        }
        
        public ExecuteSimpleCommandResponse(string returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="QueryDatastorePerformanceSummary", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class QueryDatastorePerformanceSummaryRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        public Vim25Api.ManagedObjectReference datastore;
        
        public QueryDatastorePerformanceSummaryRequest() {
        }
        
        public QueryDatastorePerformanceSummaryRequest(Vim25Api.ManagedObjectReference _this, Vim25Api.ManagedObjectReference datastore) {
            this._this = _this;
            this.datastore = datastore;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="QueryDatastorePerformanceSummaryResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class QueryDatastorePerformanceSummaryResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.StoragePerformanceSummary[] returnval;
        
        public QueryDatastorePerformanceSummaryResponse() {
        }
        
        public QueryDatastorePerformanceSummaryResponse(Vim25Api.StoragePerformanceSummary[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="ApplyStorageDrsRecommendation_Task", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class ApplyStorageDrsRecommendation_TaskRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute("key")]
        public string[] key;
        
        public ApplyStorageDrsRecommendation_TaskRequest() {
        }
        
        public ApplyStorageDrsRecommendation_TaskRequest(Vim25Api.ManagedObjectReference _this, string[] key) {
            this._this = _this;
            this.key = key;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="ApplyStorageDrsRecommendation_TaskResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class ApplyStorageDrsRecommendation_TaskResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference returnval;
        
        public ApplyStorageDrsRecommendation_TaskResponse() {
        }
        
        public ApplyStorageDrsRecommendation_TaskResponse(Vim25Api.ManagedObjectReference returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="CancelStorageDrsRecommendation", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class CancelStorageDrsRecommendationRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute("key")]
        public string[] key;
        
        public CancelStorageDrsRecommendationRequest() {
        }
        
        public CancelStorageDrsRecommendationRequest(Vim25Api.ManagedObjectReference _this, string[] key) {
            this._this = _this;
            this.key = key;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="CancelStorageDrsRecommendationResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class CancelStorageDrsRecommendationResponse {
        
        public CancelStorageDrsRecommendationResponse() {
        }
    }

    [System.ServiceModel.MessageContractAttribute(WrapperName="ReadNextTasks", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class ReadNextTasksRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        public int maxCount;
        
        public ReadNextTasksRequest() {
        }
        
        public ReadNextTasksRequest(Vim25Api.ManagedObjectReference _this, int maxCount) {
            this._this = _this;
            this.maxCount = maxCount;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="ReadNextTasksResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class ReadNextTasksResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.TaskInfo[] returnval;
        
        public ReadNextTasksResponse() {
        }
        
        public ReadNextTasksResponse(Vim25Api.TaskInfo[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="ReadPreviousTasks", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class ReadPreviousTasksRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        public int maxCount;
        
        public ReadPreviousTasksRequest() {
        }
        
        public ReadPreviousTasksRequest(Vim25Api.ManagedObjectReference _this, int maxCount) {
            this._this = _this;
            this.maxCount = maxCount;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="ReadPreviousTasksResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class ReadPreviousTasksResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.TaskInfo[] returnval;
        
        public ReadPreviousTasksResponse() {
        }
        
        public ReadPreviousTasksResponse(Vim25Api.TaskInfo[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="RetrieveUserGroups", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class RetrieveUserGroupsRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        public string domain;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=2)]
        public string searchStr;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=3)]
        public string belongsToGroup;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=4)]
        public string belongsToUser;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=5)]
        public bool exactMatch;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=6)]
        public bool findUsers;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=7)]
        public bool findGroups;
        
        public RetrieveUserGroupsRequest() {
        }
        
        public RetrieveUserGroupsRequest(Vim25Api.ManagedObjectReference _this, string domain, string searchStr, string belongsToGroup, string belongsToUser, bool exactMatch, bool findUsers, bool findGroups) {
            this._this = _this;
            this.domain = domain;
            this.searchStr = searchStr;
            this.belongsToGroup = belongsToGroup;
            this.belongsToUser = belongsToUser;
            this.exactMatch = exactMatch;
            this.findUsers = findUsers;
            this.findGroups = findGroups;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="RetrieveUserGroupsResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class RetrieveUserGroupsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.UserSearchResult[] returnval;
        
        public RetrieveUserGroupsResponse() {
        }
        
        public RetrieveUserGroupsResponse(Vim25Api.UserSearchResult[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="UpdateLinkedChildren", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class UpdateLinkedChildrenRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute("addChangeSet")]
        public VirtualAppLinkInfo[] addChangeSet;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=2)]
        [System.Xml.Serialization.XmlElementAttribute("removeSet")]
        public Vim25Api.ManagedObjectReference[] removeSet;
        
        public UpdateLinkedChildrenRequest() {
        }
        
        public UpdateLinkedChildrenRequest(Vim25Api.ManagedObjectReference _this, VirtualAppLinkInfo[] addChangeSet, Vim25Api.ManagedObjectReference[] removeSet) {
            this._this = _this;
            this.addChangeSet = addChangeSet;
            this.removeSet = removeSet;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="UpdateLinkedChildrenResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class UpdateLinkedChildrenResponse {
        
        public UpdateLinkedChildrenResponse() {
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="MoveVirtualDisk_Task", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class MoveVirtualDisk_TaskRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        public string sourceName;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=2)]
        public Vim25Api.ManagedObjectReference sourceDatacenter;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=3)]
        public string destName;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=4)]
        public Vim25Api.ManagedObjectReference destDatacenter;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=5)]
        public bool force;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=6)]
        [System.Xml.Serialization.XmlElementAttribute("profile")]
        public Vim25Api.VirtualMachineProfileSpec[] profile;
        
        public MoveVirtualDisk_TaskRequest() {
        }
        
        public MoveVirtualDisk_TaskRequest(Vim25Api.ManagedObjectReference _this, string sourceName, Vim25Api.ManagedObjectReference sourceDatacenter, string destName, Vim25Api.ManagedObjectReference destDatacenter, bool force, Vim25Api.VirtualMachineProfileSpec[] profile) {
            this._this = _this;
            this.sourceName = sourceName;
            this.sourceDatacenter = sourceDatacenter;
            this.destName = destName;
            this.destDatacenter = destDatacenter;
            this.force = force;
            this.profile = profile;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="MoveVirtualDisk_TaskResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class MoveVirtualDisk_TaskResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference returnval;
        
        public MoveVirtualDisk_TaskResponse() {
        }
        
        public MoveVirtualDisk_TaskResponse(Vim25Api.ManagedObjectReference returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="SetDisplayTopology", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class SetDisplayTopologyRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute("displays")]
        public Vim25Api.VirtualMachineDisplayTopology[] displays;
        
        public SetDisplayTopologyRequest() {
        }
        
        public SetDisplayTopologyRequest(Vim25Api.ManagedObjectReference _this, Vim25Api.VirtualMachineDisplayTopology[] displays) {
            this._this = _this;
            this.displays = displays;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="SetDisplayTopologyResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class SetDisplayTopologyResponse {
        
        public SetDisplayTopologyResponse() {
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="PromoteDisks_Task", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class PromoteDisks_TaskRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        public bool unlink;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=2)]
        [System.Xml.Serialization.XmlElementAttribute("disks")]
        public VirtualDisk[] disks;
        
        public PromoteDisks_TaskRequest() {
        }
        
        public PromoteDisks_TaskRequest(Vim25Api.ManagedObjectReference _this, bool unlink, VirtualDisk[] disks) {
            this._this = _this;
            this.unlink = unlink;
            this.disks = disks;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="PromoteDisks_TaskResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class PromoteDisks_TaskResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference returnval;
        
        public PromoteDisks_TaskResponse() {
        }
        
        public PromoteDisks_TaskResponse(Vim25Api.ManagedObjectReference returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="QueryUnownedFiles", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class QueryUnownedFilesRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        public QueryUnownedFilesRequest() {
        }
        
        public QueryUnownedFilesRequest(Vim25Api.ManagedObjectReference _this) {
            this._this = _this;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="QueryUnownedFilesResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class QueryUnownedFilesResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public string[] returnval;
        
        public QueryUnownedFilesResponse() {
        }
        
        public QueryUnownedFilesResponse(string[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="QueryFaultToleranceCompatibility", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class QueryFaultToleranceCompatibilityRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        public QueryFaultToleranceCompatibilityRequest() {
        }
        
        public QueryFaultToleranceCompatibilityRequest(Vim25Api.ManagedObjectReference _this) {
            this._this = _this;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="QueryFaultToleranceCompatibilityResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class QueryFaultToleranceCompatibilityResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.LocalizedMethodFault[] returnval;
        
        public QueryFaultToleranceCompatibilityResponse() {
        }
        
        public QueryFaultToleranceCompatibilityResponse(Vim25Api.LocalizedMethodFault[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="QueryFaultToleranceCompatibilityEx", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class QueryFaultToleranceCompatibilityExRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        public bool forLegacyFt;
        
        public QueryFaultToleranceCompatibilityExRequest() {
        }
        
        public QueryFaultToleranceCompatibilityExRequest(Vim25Api.ManagedObjectReference _this, bool forLegacyFt) {
            this._this = _this;
            this.forLegacyFt = forLegacyFt;
        }
    }
    
    [System.ServiceModel.MessageContractAttribute(WrapperName="QueryFaultToleranceCompatibilityExResponse", WrapperNamespace="urn:vim25", IsWrapped=true)]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    public partial class QueryFaultToleranceCompatibilityExResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.LocalizedMethodFault[] returnval;
        
        public QueryFaultToleranceCompatibilityExResponse() {
        }
        
        public QueryFaultToleranceCompatibilityExResponse(Vim25Api.LocalizedMethodFault[] returnval) {
            this.returnval = returnval;
        }
    }
}
