using EvteTo.MP.RestBase.Client.Helpers;
using System;
using System.Collections.Generic;

namespace EvteTo.MP.RestBase.Client
{
    /// <summary>
    /// Provides a session representation that can be used to work with EvteTo ESXi and vCenter products.
    /// </summary>
    public class EvteToSession
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="EvteToSession"/> class.
        /// </summary>
        /// <param name="host">The host.</param>
        /// <param name="username">The username.</param>
        /// <param name="password">The password.</param>
        /// <exception cref="ArgumentNullException">host</exception>
        /// <exception cref="ArgumentNullException">username</exception>
        /// <exception cref="ArgumentNullException">password</exception>
        public EvteToSession(string host, string username, string password)
        {
            // Each argument is null-checked and stored before InitializeSession runs, so a null
            // argument throws ArgumentNullException without any network call being made.
            Host = host ?? throw new ArgumentNullException(nameof(host));
            UserName = username ?? throw new ArgumentNullException(nameof(username));
            Password = password ?? throw new ArgumentNullException(nameof(password));
            // The constructor does network work: it retrieves the service content and logs in, so
            // constructing a session can block or throw on connection or login failure.
            InitializeSession(host, username, password);
        }

        /// <summary>
        /// Gets the host.
        /// </summary>
        /// <value>
        /// The host.
        /// </value>
        public readonly string Host;

        /// <summary>
        /// Gets the name of the user.
        /// </summary>
        /// <value>
        /// The name of the user.
        /// </value>
        public readonly string UserName;

        /// <summary>
        /// Gets the password.
        /// </summary>
        /// <value>
        /// The password.
        /// </value>
        public readonly string Password;

        /// <summary>
        /// The lock
        /// </summary>
        private readonly object _lock = new object();

        /// <summary>
        /// Gets or sets the vim service.
        /// </summary>
        /// <value>
        /// The vim service.
        /// </value>
        public VimApi_51.VimService VimService { get; private set; } = new VimApi_51.VimService();

        /// <summary>
        /// Gets or sets the service instance.
        /// </summary>
        /// <value>
        /// The service instance.
        /// </value>
        public VimApi_51.ManagedObjectReference ServiceInstance { get; private set; }

        /// <summary>
        /// Gets or sets the service content.
        /// </summary>
        /// <value>
        /// The service content.
        /// </value>
        public VimApi_51.ServiceContent ServiceContent { get; private set; }

        /// <summary>
        /// Gets or sets the user session. e.g. the session details obtained via .Login
        /// </summary>
        /// <value>
        /// The session.
        /// </value>
        public VimApi_51.UserSession Session { get; private set; }

        /// <summary>
        /// Gets or sets the mapped counters.
        /// </summary>
        /// <value>
        /// The mapped counters.
        /// </value>
        public Dictionary<string, VimApi_51.PerfCounterInfo> MappedPerformanceCounters { get; set; } = null;

        /// <summary>
        /// Initializes the session. Internal function to establish session for VimService.
        /// </summary>
        /// <param name="host">The host.</param>
        /// <param name="username">The username.</param>
        /// <param name="password">The password.</param>
        private void InitializeSession(string host, string username, string password)
        {
            // The root managed object reference is built by hand with type and value both
            // "ServiceInstance"; RetrieveServiceContent needs it to return the session manager and
            // other roots.
            ServiceInstance = new VimApi_51.ManagedObjectReference { type = "ServiceInstance", Value = "ServiceInstance" };
            VimService.Url = Utilities.GetUrlHost(host);
            // The web-service timeout is in milliseconds, so 300000 gives each call five minutes
            // before it fails.
            VimService.Timeout = 300000;
            // A cookie container must be set before the first call so the session cookie returned
            // by Login is kept and sent with later requests on this VimService.
            VimService.CookieContainer = new System.Net.CookieContainer();
            // ServiceContent must be retrieved before Login, because Login, Logout and
            // TerminateSession all address ServiceContent.sessionManager.
            ServiceContent = VimService.RetrieveServiceContent(ServiceInstance);
            Login();
        }

        /// <summary>
        /// Logins this instance.
        /// </summary>
        public void Login()
        {
            // The lock serialises Login, Logout and TerminateSession on this instance so that
            // Session is not replaced while another of them uses it.
            lock (_lock)
                Session = VimService.Login(ServiceContent.sessionManager, UserName, Password, "en");
        }

        /// <summary>
        /// Logouts this instance.
        /// </summary>
        public void Logout()
        {
            lock (_lock)
                VimService.Logout(ServiceContent.sessionManager);
        }

        /// <summary>
        /// Terminates the session.
        /// </summary>
        public void TerminateSession()
        {
            // Session.key comes from the last successful Login; if no login has succeeded, Session
            // is null and this line throws.
            lock (_lock)
                VimService.TerminateSession(ServiceContent.sessionManager, new string[] { Session.key });
        }
    }
}
