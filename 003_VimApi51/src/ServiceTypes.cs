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

    /// <summary>What RetrieveServiceContent gives: the server's description and its session manager.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class ServiceContent {

        public AboutInfo about;

        public ManagedObjectReference sessionManager;
    }

    /// <summary>The session that Login opens.</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class UserSession {

        public string key;

        public string userName;
    }

    /// <summary>Product description of a server or host (full name, version, build).</summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="urn:vim25")]
    public partial class AboutInfo {

        public string fullName;

        public string version;

        public string build;
    }
}
