Imports System.Net
Imports System.Net.Sockets
Imports CoreL
Imports Sysavia.Common.Logging

' 002 licensing: a LicenseManager reports its state, then its LicensingClient tests the LMS
' (not reachable from here).
Module Program

    Sub Main()
        Dim logger As New AdvancedLogger("CoreLExample")
        Dim statusXml As String = New LicenseStatus With {.Product = SysaviaProducts.ReportTool}.ToXml()
        Dim manager As New LicenseManager(SysaviaProducts.ReportTool, logger, Function() statusXml, Sub(xml) statusXml = xml)
        manager.LoadStatus()

        Dim err As String = ""
        Console.WriteLine("Licensed: " & manager.IsLicensed(err))
        Console.WriteLine("Reason:   " & manager.Settings.FailReason.ToString())
        Console.WriteLine("Message:  " & err)
        Console.WriteLine("Hardware: " & manager.HID_Hardware)

        ' Any proxy is a closed port on 127.0.0.1, so no request leaves this machine.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port)
        listener.Stop()
        Console.WriteLine("LMS " & manager.Connection.URL & " test: " & manager.Connection.Test(logger))
    End Sub

End Module
