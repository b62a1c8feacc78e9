namespace VimApi_51 {
    using System.Xml.Serialization;

    /// <summary>A reference to a server-side object: its type as an attribute, its id as the element text.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class ManagedObjectReference {

        [System.Xml.Serialization.XmlAttributeAttribute()]
        public string type;

        [System.Xml.Serialization.XmlTextAttribute()]
        public string Value;
    }

    /// <summary>The roots and managers the server names in answer to RetrieveServiceContent.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class ServiceContent {

        public ManagedObjectReference rootFolder;

        public ManagedObjectReference propertyCollector;

        public AboutInfo about;

        public ManagedObjectReference sessionManager;
    }

    /// <summary>The session that Login opens.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class UserSession {

        public string key;

        public string userName;

        public string fullName;

        public System.DateTime loginTime;

        public string locale;
    }

    /// <summary>Product description of a server or host (name, version, build, vendor, locale, OS type).</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class AboutInfo {

        public string name;

        public string fullName;

        public string vendor;

        public string version;

        public string build;

        public string localeVersion;

        public string localeBuild;

        public string osType;

        public string productLineId;

        public string apiType;

        public string apiVersion;

        public string instanceUuid;
    }
}
