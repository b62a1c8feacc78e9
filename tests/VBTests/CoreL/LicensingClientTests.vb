Imports System.Net
Imports System.Net.Sockets
Imports CoreL
Imports Sysavia.Common.Logging
Imports Xunit

Namespace CoreLTests

    ' The LMS name does not resolve, and the default proxy is a closed port on 127.0.0.1.
    Public Class LicensingClientTests

        <Fact>
        Public Sub Requests_ReportNotReachable()
            Dim logger As New AdvancedLogger("CoreLTests")
            ' Binding port 0 lets the system choose a free port. Stopping the listener leaves that
            ' port closed, so connections through the proxy are refused.
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            listener.Start()
            Dim closedPort As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
            listener.Stop()
            ' The process-wide default proxy is saved here and restored in Finally, so other tests
            ' do not see the dead proxy.
            Dim saved As IWebProxy = WebRequest.DefaultWebProxy
            WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & closedPort)
            Try
                ' LoadStatus runs, with a status that names only the product, before Connection is
                ' read.
                Dim m As New LicenseManager("CoreLTests.Client", logger, Function() New LicenseStatus With {.Product = "P"}.ToXml(), Sub(x)
                                                                                                                                   End Sub)
                m.LoadStatus()
                Dim client As LicensingClient = m.Connection

                ' The test call fails and the invalidation request returns Nothing. IsViaProxy
                ' stays False even though a default proxy is set.
                Assert.False(client.Test(logger))
                Assert.Null(client.RequestLicenseInvalidation(logger))
                Assert.False(client.IsViaProxy)
            Finally
                WebRequest.DefaultWebProxy = saved
            End Try
        End Sub

    End Class

End Namespace
