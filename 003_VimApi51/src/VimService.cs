/*
 * A typed SOAP client for the urn:vim25 web service, built on SoapHttpClientProtocol, which turns
 * each method call into an HTTP POST carrying a document/literal SOAP envelope and turns the reply
 * back into typed objects. Every shown operation follows the same path: the method packs its
 * arguments into an object array, passes it with the operation name to Invoke, and then casts the
 * first result if there is one. The Url and the completion events on this instance are shared by
 * all calls made through it. Session cookies from Login carry over to later calls only when a
 * CookieContainer has been assigned to this instance.
 */
namespace VimApi_51 {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using VimApi;    
    
    [System.Web.Services.WebServiceBindingAttribute(Name="VimBinding", Namespace="urn:vim25")]
    public partial class VimService : System.Web.Services.Protocols.SoapHttpClientProtocol {

        public VimService() {
            // Every instance starts out pointing at the local host, so a caller who wants another
            // server must set Url before the first call. All later Invoke calls post to whatever
            // Url holds at that moment.
            this.Url = "https://localhost/sdk/vimService";
        }

        /// <summary>
        /// Each of these public events takes a handler type named after a single service operation.
        /// Subscribers attach to this particular instance, so handlers added to one VimService
        /// object are never seen by another.
        /// </summary>
        public event AddAuthorizationRoleCompletedEventHandler AddAuthorizationRoleCompleted;

        public event RemoveAuthorizationRoleCompletedEventHandler RemoveAuthorizationRoleCompleted;

        public event UpdateAuthorizationRoleCompletedEventHandler UpdateAuthorizationRoleCompleted;

        public event MergePermissionsCompletedEventHandler MergePermissionsCompleted;

        public event RetrieveRolePermissionsCompletedEventHandler RetrieveRolePermissionsCompleted;

        public event RetrieveEntityPermissionsCompletedEventHandler RetrieveEntityPermissionsCompleted;

        public event RetrieveAllPermissionsCompletedEventHandler RetrieveAllPermissionsCompleted;

        public event SetEntityPermissionsCompletedEventHandler SetEntityPermissionsCompleted;

        public event ResetEntityPermissionsCompletedEventHandler ResetEntityPermissionsCompleted;

        public event RemoveEntityPermissionCompletedEventHandler RemoveEntityPermissionCompleted;

        public event HasPrivilegeOnEntityCompletedEventHandler HasPrivilegeOnEntityCompleted;

        public event ReconfigureCluster_TaskCompletedEventHandler ReconfigureCluster_TaskCompleted;

        public event ApplyRecommendationCompletedEventHandler ApplyRecommendationCompleted;

        public event CancelRecommendationCompletedEventHandler CancelRecommendationCompleted;

        public event RecommendHostsForVmCompletedEventHandler RecommendHostsForVmCompleted;

        public event AddHost_TaskCompletedEventHandler AddHost_TaskCompleted;

        public event MoveInto_TaskCompletedEventHandler MoveInto_TaskCompleted;

        public event MoveHostInto_TaskCompletedEventHandler MoveHostInto_TaskCompleted;

        public event RefreshRecommendationCompletedEventHandler RefreshRecommendationCompleted;

        public event RetrieveDasAdvancedRuntimeInfoCompletedEventHandler RetrieveDasAdvancedRuntimeInfoCompleted;

        public event ClusterEnterMaintenanceModeCompletedEventHandler ClusterEnterMaintenanceModeCompleted;

        public event ReconfigureComputeResource_TaskCompletedEventHandler ReconfigureComputeResource_TaskCompleted;

        public event AddCustomFieldDefCompletedEventHandler AddCustomFieldDefCompleted;

        public event RemoveCustomFieldDefCompletedEventHandler RemoveCustomFieldDefCompleted;

        public event RenameCustomFieldDefCompletedEventHandler RenameCustomFieldDefCompleted;

        public event SetFieldCompletedEventHandler SetFieldCompleted;

        public event DoesCustomizationSpecExistCompletedEventHandler DoesCustomizationSpecExistCompleted;

        public event GetCustomizationSpecCompletedEventHandler GetCustomizationSpecCompleted;

        public event CreateCustomizationSpecCompletedEventHandler CreateCustomizationSpecCompleted;

        public event OverwriteCustomizationSpecCompletedEventHandler OverwriteCustomizationSpecCompleted;

        public event DeleteCustomizationSpecCompletedEventHandler DeleteCustomizationSpecCompleted;

        public event DuplicateCustomizationSpecCompletedEventHandler DuplicateCustomizationSpecCompleted;

        public event RenameCustomizationSpecCompletedEventHandler RenameCustomizationSpecCompleted;

        public event CustomizationSpecItemToXmlCompletedEventHandler CustomizationSpecItemToXmlCompleted;

        public event XmlToCustomizationSpecItemCompletedEventHandler XmlToCustomizationSpecItemCompleted;

        public event CheckCustomizationResourcesCompletedEventHandler CheckCustomizationResourcesCompleted;

        public event QueryConnectionInfoCompletedEventHandler QueryConnectionInfoCompleted;

        public event PowerOnMultiVM_TaskCompletedEventHandler PowerOnMultiVM_TaskCompleted;

        public event queryDatacenterConfigOptionDescriptorCompletedEventHandler queryDatacenterConfigOptionDescriptorCompleted;

        public event ReconfigureDatacenter_TaskCompletedEventHandler ReconfigureDatacenter_TaskCompleted;

        public event RefreshDatastoreCompletedEventHandler RefreshDatastoreCompleted;

        public event RefreshDatastoreStorageInfoCompletedEventHandler RefreshDatastoreStorageInfoCompleted;

        public event UpdateVirtualMachineFiles_TaskCompletedEventHandler UpdateVirtualMachineFiles_TaskCompleted;

        public event RenameDatastoreCompletedEventHandler RenameDatastoreCompleted;

        public event DestroyDatastoreCompletedEventHandler DestroyDatastoreCompleted;

        public event DatastoreEnterMaintenanceModeCompletedEventHandler DatastoreEnterMaintenanceModeCompleted;

        public event DatastoreExitMaintenanceMode_TaskCompletedEventHandler DatastoreExitMaintenanceMode_TaskCompleted;

        public event QueryDescriptionsCompletedEventHandler QueryDescriptionsCompleted;

        public event BrowseDiagnosticLogCompletedEventHandler BrowseDiagnosticLogCompleted;

        public event GenerateLogBundles_TaskCompletedEventHandler GenerateLogBundles_TaskCompleted;

        public event FetchDVPortKeysCompletedEventHandler FetchDVPortKeysCompleted;

        public event FetchDVPortsCompletedEventHandler FetchDVPortsCompleted;

        public event QueryUsedVlanIdInDvsCompletedEventHandler QueryUsedVlanIdInDvsCompleted;

        public event ReconfigureDvs_TaskCompletedEventHandler ReconfigureDvs_TaskCompleted;

        public event PerformDvsProductSpecOperation_TaskCompletedEventHandler PerformDvsProductSpecOperation_TaskCompleted;

        public event MergeDvs_TaskCompletedEventHandler MergeDvs_TaskCompleted;

        public event AddDVPortgroup_TaskCompletedEventHandler AddDVPortgroup_TaskCompleted;

        public event MoveDVPort_TaskCompletedEventHandler MoveDVPort_TaskCompleted;

        public event UpdateDvsCapabilityCompletedEventHandler UpdateDvsCapabilityCompleted;

        public event ReconfigureDVPort_TaskCompletedEventHandler ReconfigureDVPort_TaskCompleted;

        public event RefreshDVPortStateCompletedEventHandler RefreshDVPortStateCompleted;

        public event RectifyDvsHost_TaskCompletedEventHandler RectifyDvsHost_TaskCompleted;

        public event UpdateNetworkResourcePoolCompletedEventHandler UpdateNetworkResourcePoolCompleted;

        public event AddNetworkResourcePoolCompletedEventHandler AddNetworkResourcePoolCompleted;

        public event RemoveNetworkResourcePoolCompletedEventHandler RemoveNetworkResourcePoolCompleted;

        public event EnableNetworkResourceManagementCompletedEventHandler EnableNetworkResourceManagementCompleted;

        public event DVSRollback_TaskCompletedEventHandler DVSRollback_TaskCompleted;

        public event CreateDVPortgroup_TaskCompletedEventHandler CreateDVPortgroup_TaskCompleted;

        public event UpdateDVSHealthCheckConfig_TaskCompletedEventHandler UpdateDVSHealthCheckConfig_TaskCompleted;

        public event LookupDvPortGroupCompletedEventHandler LookupDvPortGroupCompleted;

        public event QueryConfigOptionDescriptorCompletedEventHandler QueryConfigOptionDescriptorCompleted;

        /// <summary>
        /// The action string becomes the SOAPAction header. Wrapped style puts the arguments inside
        /// an element named after the operation in the urn:vim25 namespace. The returnval attribute
        /// maps the reply element of that name onto the return value.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:vim25/5.1", RequestNamespace="urn:vim25", ResponseNamespace="urn:vim25", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("returnval")]
        public ServiceContent RetrieveServiceContent(ManagedObjectReference _this) {
            // Invoke sends the values in the order they appear in the array, matched to the
            // parameters of the calling method. A SOAP fault in the reply comes back as a thrown
            // SoapException, not as a result.
            object[] results = this.Invoke("RetrieveServiceContent", new object[] {
                        _this});
            // The reply holds one out value, the returnval element, so index 0 is the deserialized
            // ServiceContent. The cast can throw only if the reply cannot be read as that type.
            return ((ServiceContent)(results[0]));
        }

        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:vim25/5.1", RequestNamespace="urn:vim25", ResponseNamespace="urn:vim25", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        [return: System.Xml.Serialization.XmlElementAttribute("returnval")]
        public UserSession Login(ManagedObjectReference _this, string userName, string password, string locale) {
            // The array order must match the parameter list of Login. For example, swapping
            // userName and password here would send each value under the other's element name.
            object[] results = this.Invoke("Login", new object[] {
                        _this,
                        userName,
                        password,
                        locale});
            // As with RetrieveServiceContent, the single returnval element arrives at index 0 and
            // is cast to UserSession.
            return ((UserSession)(results[0]));
        }

        /// <summary>
        /// This attribute has no return mapping because the method is void, so the reply needs only
        /// to arrive without a fault.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:vim25/5.1", RequestNamespace="urn:vim25", ResponseNamespace="urn:vim25", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void Logout(ManagedObjectReference _this) {
            // The result array is dropped. A successful call shows only that no exception was
            // thrown.
            this.Invoke("Logout", new object[] {
                        _this});
        }

        /// <summary>
        /// The XmlElement attribute on the array makes each string go out as its own repeated
        /// sessionId element, with no wrapping container element. An empty array therefore sends no
        /// sessionId elements at all.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("urn:vim25/5.1", RequestNamespace="urn:vim25", ResponseNamespace="urn:vim25", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void TerminateSession(ManagedObjectReference _this, [System.Xml.Serialization.XmlElementAttribute("sessionId")] string[] sessionId) {
            // The array is passed through unchanged as the second argument. As with Logout,
            // nothing in the reply is read back.
            this.Invoke("TerminateSession", new object[] {
                        _this,
                        sessionId});
        }
    }
}
