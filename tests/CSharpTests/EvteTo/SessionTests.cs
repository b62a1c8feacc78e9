using System.Web.Services.Protocols;
using EvteTo.MP.RestBase.Client;
using VCenterStandIn;
using Xunit;

namespace EvteTo.Tests.Client
{
    public class SessionTests
    {
        [Fact]
        public void Session_logs_in_logs_out_and_terminates_against_the_stand_in()
        {
            using (var server = new VCenterServer(VCenterServer.FreePort(), "administrator", "secret").Start())
            {
                var session = new EvteToSession(server.Url, "administrator", "secret");
                Assert.Equal("administrator", session.Session.userName);
                Assert.Equal("SessionManager", session.ServiceContent.sessionManager.Value);

                session.Logout();
                Assert.Throws<SoapException>(() => session.Logout());

                // Logout ended the session, so it logs in again before terminating.
                session.Login();
                session.TerminateSession();
                Assert.Throws<SoapException>(() => session.TerminateSession());

                // The constructor logs in, so a wrong password fails there with the server's
                // InvalidLogin fault.
                Assert.Throws<SoapException>(() => new EvteToSession(server.Url, "administrator", "wrong"));
            }
        }
    }
}
