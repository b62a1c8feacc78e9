// Stands in for a vCenter server: its SOAP web service (urn:vim25, document/literal), only the four
// operations the project calls: RetrieveServiceContent, Login, Logout and TerminateSession. A plain
// stand-in for tests and examples, listening on http://127.0.0.1:<port>/ (any path), port chosen by the caller.
namespace VCenterStandIn {
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Net;
    using System.Net.Sockets;
    using System.Text;
    using System.Threading;
    using System.Xml.Linq;

    public class VCenterServer : IDisposable {
        const string SessionCookie = "vim_session";
        static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        static readonly XNamespace Xsi = "http://www.w3.org/2001/XMLSchema-instance";
        static readonly XNamespace Vim = "urn:vim25";

        readonly string _userName, _password;
        readonly Dictionary<string, string> _sessions = new Dictionary<string, string>();
        readonly HttpListener _listener = new HttpListener();
        Thread _thread;

        /// <summary>A server on 127.0.0.1:port that accepts only this user name and password.</summary>
        public VCenterServer(int port, string userName, string password) {
            Port = port;
            _userName = userName;
            _password = password;
            _listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
        }

        public int Port { get; }

        /// <summary>The SDK URL to give VimService.Url.</summary>
        public string Url => "http://127.0.0.1:" + Port + "/sdk/vimService";

        /// <summary>A port on 127.0.0.1 that is free now.</summary>
        public static int FreePort() {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        public VCenterServer Start() {
            _listener.Start();
            _thread = new Thread(Serve) { IsBackground = true };
            _thread.Start();
            return this;
        }

        public void Dispose() {
            if (_listener.IsListening) _listener.Stop();
            _listener.Close();
        }

        void Serve() {
            while (true) {
                HttpListenerContext ctx;
                try { ctx = _listener.GetContext(); }
                catch (Exception) { return; }
                try { Answer(ctx); }
                catch (Exception e) { Write(ctx, 500, Fault("SystemError", e.Message)); }
            }
        }

        void Answer(HttpListenerContext ctx) {
            var request = XDocument.Load(ctx.Request.InputStream);
            var call = request.Root.Element(Soap + "Body").Elements().First();
            var target = call.Element(Vim + "_this");
            string cookie = ctx.Request.Cookies[SessionCookie]?.Value?.Trim('"');
            XElement body;
            lock (_sessions) {
                switch (call.Name.LocalName) {
                    case "RetrieveServiceContent":
                        if (!Is(target, "ServiceInstance", "ServiceInstance")) { Write(ctx, 500, NotFound(target)); return; }
                        // vCenter's ServiceContent also carries rootFolder, propertyCollector and
                        // further managers. This stub returns only about and sessionManager, and
                        // its version strings are fixed.
                        body = new XElement(Vim + "returnval",
                            new XElement(Vim + "about",
                                Field("fullName", "VCenterStandIn 5.1.0"),
                                Field("version", "5.1.0"),
                                Field("build", "1")),
                            Ref("sessionManager", "SessionManager", "SessionManager"));
                        break;
                    case "Login":
                        if (!Is(target, "SessionManager", "SessionManager")) { Write(ctx, 500, NotFound(target)); return; }
                        string user = (string)call.Element(Vim + "userName");
                        if (user != _userName || (string)call.Element(Vim + "password") != _password) {
                            Write(ctx, 500, Fault("InvalidLogin", "Cannot complete login due to an incorrect user name or password."));
                            return;
                        }
                        string key = Guid.NewGuid().ToString().ToUpperInvariant();
                        _sessions[key] = user;
                        ctx.Response.AppendHeader("Set-Cookie", SessionCookie + "=\"" + key + "\"; Path=/");
                        // vCenter's UserSession also holds fields such as fullName, loginTime and
                        // locale. Here only key and userName come back, and the locale argument of
                        // Login is never read.
                        body = new XElement(Vim + "returnval",
                            Field("key", key),
                            Field("userName", user));
                        break;
                    case "Logout":
                    case "TerminateSession":
                        if (!Is(target, "SessionManager", "SessionManager")) { Write(ctx, 500, NotFound(target)); return; }
                        if (cookie == null || !_sessions.ContainsKey(cookie)) {
                            Write(ctx, 500, Fault("NotAuthenticated", "The session is not authenticated."));
                            return;
                        }
                        var ended = call.Name.LocalName == "Logout"
                            ? new[] { cookie }
                            : call.Elements(Vim + "sessionId").Select(e => e.Value).ToArray();
                        var unknown = ended.FirstOrDefault(k => !_sessions.ContainsKey(k));
                        if (unknown != null) { Write(ctx, 500, Fault("NotFound", "No session " + unknown + ".")); return; }
                        foreach (var k in ended) _sessions.Remove(k);
                        body = null;
                        break;
                    // Every other operation gets a NotSupported fault here, where a real vCenter
                    // answers it.
                    default:
                        Write(ctx, 500, Fault("NotSupported", call.Name.LocalName + " is not answered by this stand-in."));
                        return;
                }
            }
            Write(ctx, 200, new XElement(Vim + (call.Name.LocalName + "Response"), body));
        }

        static bool Is(XElement moRef, string type, string value) =>
            moRef != null && (string)moRef.Attribute("type") == type && moRef.Value == value;

        static XElement Field(string name, string value) => new XElement(Vim + name, value);

        static XElement Ref(string name, string type, string value) =>
            new XElement(Vim + name, new XAttribute("type", type), value);

        static XElement NotFound(XElement moRef) =>
            Fault("ManagedObjectNotFound", "The object " + (moRef == null ? "(none)" : moRef.Value) + " has already been deleted or has not been completely created");

        static XElement Fault(string fault, string message) =>
            new XElement(Soap + "Fault",
                new XElement("faultcode", "ServerFaultCode"),
                new XElement("faultstring", message),
                new XElement("detail",
                    new XElement(Vim + (fault + "Fault"), new XAttribute(XNamespace.Xmlns + "xsi", Xsi), new XAttribute(Xsi + "type", fault))));

        static void Write(HttpListenerContext ctx, int status, XElement content) {
            var envelope = new XElement(Soap + "Envelope",
                new XAttribute(XNamespace.Xmlns + "soapenv", Soap),
                new XElement(Soap + "Body", content));
            byte[] bytes = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n" + envelope.ToString(SaveOptions.DisableFormatting));
            ctx.Response.StatusCode = status;
            ctx.Response.ContentType = "text/xml; charset=utf-8";
            ctx.Response.ContentLength64 = bytes.Length;
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
            ctx.Response.Close();
        }
    }
}
