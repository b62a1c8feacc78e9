namespace Vim25Api {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryAvailablePartition", WrapperNamespace="urn:vim25")]
    public partial class QueryAvailablePartitionRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        public QueryAvailablePartitionRequest() {
        }
        
        public QueryAvailablePartitionRequest(Vim25Api.ManagedObjectReference _this) {
            this._this = _this;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryAvailablePartitionResponse", WrapperNamespace="urn:vim25")]
    public partial class QueryAvailablePartitionResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.HostDiagnosticPartition[] returnval;
        
        public QueryAvailablePartitionResponse() {
        }
        
        public QueryAvailablePartitionResponse(Vim25Api.HostDiagnosticPartition[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryPartitionCreateOptions", WrapperNamespace="urn:vim25")]
    public partial class QueryPartitionCreateOptionsRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        public string storageType;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=2)]
        public string diagnosticType;
        
        public QueryPartitionCreateOptionsRequest() {
        }
        
        public QueryPartitionCreateOptionsRequest(Vim25Api.ManagedObjectReference _this, string storageType, string diagnosticType) {
            this._this = _this;
            this.storageType = storageType;
            this.diagnosticType = diagnosticType;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryPartitionCreateOptionsResponse", WrapperNamespace="urn:vim25")]
    public partial class QueryPartitionCreateOptionsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.HostDiagnosticPartitionCreateOption[] returnval;
        
        public QueryPartitionCreateOptionsResponse() {
        }
        
        public QueryPartitionCreateOptionsResponse(Vim25Api.HostDiagnosticPartitionCreateOption[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="FetchSystemEventLog", WrapperNamespace="urn:vim25")]
    public partial class FetchSystemEventLogRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        public FetchSystemEventLogRequest() {
        }
        
        public FetchSystemEventLogRequest(Vim25Api.ManagedObjectReference _this) {
            this._this = _this;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="FetchSystemEventLogResponse", WrapperNamespace="urn:vim25")]
    public partial class FetchSystemEventLogResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.SystemEventInfo[] returnval;
        
        public FetchSystemEventLogResponse() {
        }
        
        public FetchSystemEventLogResponse(Vim25Api.SystemEventInfo[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="RetrieveHostAccessControlEntries", WrapperNamespace="urn:vim25")]
    public partial class RetrieveHostAccessControlEntriesRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        public RetrieveHostAccessControlEntriesRequest() {
        }
        
        public RetrieveHostAccessControlEntriesRequest(Vim25Api.ManagedObjectReference _this) {
            this._this = _this;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="RetrieveHostAccessControlEntriesResponse", WrapperNamespace="urn:vim25")]
    public partial class RetrieveHostAccessControlEntriesResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.HostAccessControlEntry[] returnval;
        
        public RetrieveHostAccessControlEntriesResponse() {
        }
        
        public RetrieveHostAccessControlEntriesResponse(Vim25Api.HostAccessControlEntry[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="UpdateSystemUsers", WrapperNamespace="urn:vim25")]
    public partial class UpdateSystemUsersRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute("users")]
        public string[] users;
        
        public UpdateSystemUsersRequest() {
        }
        
        public UpdateSystemUsersRequest(Vim25Api.ManagedObjectReference _this, string[] users) {
            this._this = _this;
            this.users = users;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryLockdownExceptions", WrapperNamespace="urn:vim25")]
    public partial class QueryLockdownExceptionsRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        public QueryLockdownExceptionsRequest() {
        }
        
        public QueryLockdownExceptionsRequest(Vim25Api.ManagedObjectReference _this) {
            this._this = _this;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryLockdownExceptionsResponse", WrapperNamespace="urn:vim25")]
    public partial class QueryLockdownExceptionsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public string[] returnval;
        
        public QueryLockdownExceptionsResponse() {
        }
        
        public QueryLockdownExceptionsResponse(string[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="UpdateLockdownExceptions", WrapperNamespace="urn:vim25")]
    public partial class UpdateLockdownExceptionsRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute("users")]
        public string[] users;
        
        public UpdateLockdownExceptionsRequest() {
        }
        
        public UpdateLockdownExceptionsRequest(Vim25Api.ManagedObjectReference _this, string[] users) {
            this._this = _this;
            this.users = users;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="fetchSoftwarePackages", WrapperNamespace="urn:vim25")]
    public partial class fetchSoftwarePackagesRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        public fetchSoftwarePackagesRequest() {
        }
        
        public fetchSoftwarePackagesRequest(Vim25Api.ManagedObjectReference _this) {
            this._this = _this;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="fetchSoftwarePackagesResponse", WrapperNamespace="urn:vim25")]
    public partial class fetchSoftwarePackagesResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.SoftwarePackage[] returnval;
        
        public fetchSoftwarePackagesResponse() {
        }
        
        public fetchSoftwarePackagesResponse(Vim25Api.SoftwarePackage[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryBoundVnicsResponse", WrapperNamespace="urn:vim25")]
    public partial class QueryBoundVnicsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.IscsiPortInfo[] returnval;
        
        public QueryBoundVnicsResponse() {
        }
        
        public QueryBoundVnicsResponse(Vim25Api.IscsiPortInfo[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryCandidateNics", WrapperNamespace="urn:vim25")]
    public partial class QueryCandidateNicsRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        public string iScsiHbaName;
        
        public QueryCandidateNicsRequest() {
        }
        
        public QueryCandidateNicsRequest(Vim25Api.ManagedObjectReference _this, string iScsiHbaName) {
            this._this = _this;
            this.iScsiHbaName = iScsiHbaName;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryCandidateNicsResponse", WrapperNamespace="urn:vim25")]
    public partial class QueryCandidateNicsResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.IscsiPortInfo[] returnval;
        
        public QueryCandidateNicsResponse() {
        }
        
        public QueryCandidateNicsResponse(Vim25Api.IscsiPortInfo[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryMigrationDependencies", WrapperNamespace="urn:vim25")]
    public partial class QueryMigrationDependenciesRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute("pnicDevice")]
        public string[] pnicDevice;
        
        public QueryMigrationDependenciesRequest() {
        }
        
        public QueryMigrationDependenciesRequest(Vim25Api.ManagedObjectReference _this, string[] pnicDevice) {
            this._this = _this;
            this.pnicDevice = pnicDevice;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryModules", WrapperNamespace="urn:vim25")]
    public partial class QueryModulesRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        public QueryModulesRequest() {
        }
        
        public QueryModulesRequest(Vim25Api.ManagedObjectReference _this) {
            this._this = _this;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryModulesResponse", WrapperNamespace="urn:vim25")]
    public partial class QueryModulesResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.KernelModuleInfo[] returnval;
        
        public QueryModulesResponse() {
        }
        
        public QueryModulesResponse(Vim25Api.KernelModuleInfo[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryNetworkHint", WrapperNamespace="urn:vim25")]
    public partial class QueryNetworkHintRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute("device")]
        public string[] device;
        
        public QueryNetworkHintRequest() {
        }
        
        public QueryNetworkHintRequest(Vim25Api.ManagedObjectReference _this, string[] device) {
            this._this = _this;
            this.device = device;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="QueryNetworkHintResponse", WrapperNamespace="urn:vim25")]
    public partial class QueryNetworkHintResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        [System.Xml.Serialization.XmlElementAttribute("returnval")]
        public Vim25Api.PhysicalNicHintInfo[] returnval;
        
        public QueryNetworkHintResponse() {
        }
        
        public QueryNetworkHintResponse(Vim25Api.PhysicalNicHintInfo[] returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="CheckHostPatch_Task", WrapperNamespace="urn:vim25")]
    public partial class CheckHostPatch_TaskRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute("metaUrls")]
        public string[] metaUrls;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=2)]
        [System.Xml.Serialization.XmlElementAttribute("bundleUrls")]
        public string[] bundleUrls;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=3)]
        public Vim25Api.HostPatchManagerPatchManagerOperationSpec spec;
        
        public CheckHostPatch_TaskRequest() {
        }
        
        public CheckHostPatch_TaskRequest(Vim25Api.ManagedObjectReference _this, string[] metaUrls, string[] bundleUrls, Vim25Api.HostPatchManagerPatchManagerOperationSpec spec) {
            this._this = _this;
            this.metaUrls = metaUrls;
            this.bundleUrls = bundleUrls;
            this.spec = spec;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="CheckHostPatch_TaskResponse", WrapperNamespace="urn:vim25")]
    public partial class CheckHostPatch_TaskResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference returnval;
        
        public CheckHostPatch_TaskResponse() {
        }
        
        public CheckHostPatch_TaskResponse(Vim25Api.ManagedObjectReference returnval) {
            this.returnval = returnval;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="ScanHostPatch_Task", WrapperNamespace="urn:vim25")]
    public partial class ScanHostPatch_TaskRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        public Vim25Api.HostPatchManagerLocator repository;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=2)]
        [System.Xml.Serialization.XmlElementAttribute("updateID")]
        public string[] updateID;
        
        public ScanHostPatch_TaskRequest() {
        }
        
        public ScanHostPatch_TaskRequest(Vim25Api.ManagedObjectReference _this, Vim25Api.HostPatchManagerLocator repository, string[] updateID) {
            this._this = _this;
            this.repository = repository;
            this.updateID = updateID;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="ScanHostPatchV2_Task", WrapperNamespace="urn:vim25")]
    public partial class ScanHostPatchV2_TaskRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference _this;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=1)]
        [System.Xml.Serialization.XmlElementAttribute("metaUrls")]
        public string[] metaUrls;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=2)]
        [System.Xml.Serialization.XmlElementAttribute("bundleUrls")]
        public string[] bundleUrls;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=3)]
        public Vim25Api.HostPatchManagerPatchManagerOperationSpec spec;
        
        public ScanHostPatchV2_TaskRequest() {
        }
        
        public ScanHostPatchV2_TaskRequest(Vim25Api.ManagedObjectReference _this, string[] metaUrls, string[] bundleUrls, Vim25Api.HostPatchManagerPatchManagerOperationSpec spec) {
            this._this = _this;
            this.metaUrls = metaUrls;
            this.bundleUrls = bundleUrls;
            this.spec = spec;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=true, WrapperName="ScanHostPatchV2_TaskResponse", WrapperNamespace="urn:vim25")]
    public partial class ScanHostPatchV2_TaskResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="urn:vim25", Order=0)]
        public Vim25Api.ManagedObjectReference returnval;
        
        public ScanHostPatchV2_TaskResponse() {
        }
        
        public ScanHostPatchV2_TaskResponse(Vim25Api.ManagedObjectReference returnval) {
            this.returnval = returnval;
        }
    }
}
