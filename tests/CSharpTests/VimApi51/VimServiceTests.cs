/*
 * Starts a local VCenterServer on a free port for each test instance and drives VimService against
 * it, checking service content retrieval, login and logout. The constructor fetches the service
 * content first because Login and Logout need the sessionManager reference it holds, and Dispose
 * stops the server.
 */
using System;
using System.Net;
using System.Web.Services.Protocols;
using VCenterStandIn;
using VimApi_51;
using Xunit;

namespace EvteTo.Tests.VimApi51
{
    public class VimServiceTests : IDisposable
    {
        /// <summary>
        /// Field initializers run before the constructor body, so the server is already running
        /// when its Url is read.
        /// </summary>
        readonly VCenterServer _server = new VCenterServer(VCenterServer.FreePort(), "admin", "secret").Start();
        readonly VimService _service;
        readonly ServiceContent _content;

        public VimServiceTests()
        {
            // The cookie container keeps what the server sets at Login, so later calls belong to
            // the same session.
            _service = new VimService { Url = _server.Url, CookieContainer = new CookieContainer() };
            _content = _service.RetrieveServiceContent(new ManagedObjectReference { type = "ServiceInstance", Value = "ServiceInstance" });
        }

        public void Dispose() => _server.Dispose();

        [Fact]
        public void RetrievesContentLogsInAndOut()
        {
            Assert.Equal("SessionManager", _content.sessionManager.type);
            var session = _service.Login(_content.sessionManager, "admin", "secret", "en");
            Assert.Equal("admin", session.userName);
            Assert.False(string.IsNullOrEmpty(session.key));
            _service.Logout(_content.sessionManager);
            // the session has ended, so a second logout is refused
            Assert.Throws<SoapException>(() => _service.Logout(_content.sessionManager));
        }
    }
}
