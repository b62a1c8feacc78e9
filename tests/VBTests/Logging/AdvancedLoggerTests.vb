Imports System.IO
Imports Gurock.SmartInspect
Imports Sysavia.Common.Logging
Imports Xunit

Namespace Logging
    Public Class AdvancedLoggerTests
        ''' <summary>
        ''' Each call gives a new .sil path in the temp folder, so tests never read each other's
        ''' logs.
        ''' </summary>
        Friend Shared Function NewLogFile() As String
            Return Path.Combine(Path.GetTempPath, "vbtests-" & Guid.NewGuid.ToString("N") & ".sil")
        End Function

        ''' <summary>A session with a method entered and left, a warning, an error and an exception.</summary>
        Friend Shared Function WriteSampleLog() As String
            ' The password text appears both in a method argument and in an exception message, so
            ' masking is checked in both places.
            Dim file = NewLogFile()
            Dim logger As New AdvancedLogger("LoggerTests", file)
            ' The expected title "order.Save(password=*****, id=7) [new]" shows how the arguments
            ' are used: the second becomes the prefix, the third goes in brackets and the rest
            ' become parameters.
            logger.EnterMethod("Save", "order", "new", "password=secret1", "id=7")
            logger.Warning("disk almost full")
            logger.Error("order rejected")
            logger.LogException(New InvalidOperationException("no stock, password=secret1"))
            ' Passing True makes the closing title say "succeeded".
            logger.LeaveMethod(True)
            Return file
        End Function

        ''' <summary>
        ''' The test fails if the reader reports any error text.
        ''' </summary>
        Friend Shared Function ReadEntries(file As String) As List(Of Packet)
            Dim err As String = ""
            Dim packets = SmartInspectLogFile.ReadPackets(file, err, Nothing)
            Assert.Equal("", err)
            Return packets
        End Function

        <Fact>
        Public Sub SessionIsWrittenWithPasswordMasked()
            Dim file = WriteSampleLog()
            Dim packets = ReadEntries(file)
            Dim entries = packets.OfType(Of LogEntry).ToList

            ' LogException is written as an Error entry, which gives two Errors. Entering and
            ' leaving the method also write ProcessFlow packets.
            Assert.Equal({"EnterMethod", "Warning", "Error", "Error", "LeaveMethod"}, entries.Select(Function(e) e.LogEntryType.ToString))
            Assert.Equal("order.Save(password=*****, id=7) [new]", entries(0).Title)
            Assert.Equal("InvalidOperationException: no stock, password=*****", entries(3).Title)
            Assert.StartsWith("order.Save(password=*****, id=7) [new] - succeeded (", entries(4).Title)
            Assert.Equal({"EnterMethod", "LeaveMethod"}, packets.OfType(Of ProcessFlow).Select(Function(p) p.ProcessFlowType.ToString))
            ' The raw file must not contain the password anywhere, not only in titles.
            Assert.DoesNotContain("secret1", System.IO.File.ReadAllText(file))
        End Sub

        <Fact>
        Public Sub PasswordsInSoapAndValuesAreMasked()
            Dim file = NewLogFile()
            ' WriteSOAPout_Enabled is switched on for LogSOAPout; LogSOAPin is expected to add no
            ' titled entry here.
            Dim logger As New AdvancedLogger("LoggerTests", file) With {.WriteSOAPout_Enabled = True}
            logger.LogSOAPout("<login><user>ann</user><ns:password>s3cret</ns:password></login>", "http://127.0.0.1/axl")
            logger.LogSOAPin("<ok/>")
            ' LogValue's title has the form name = value, and for "pwd" the value is masked.
            logger.LogValue("hunter2", "pwd")

            Dim entries = ReadEntries(file).OfType(Of LogEntry).ToList
            Assert.Equal({"SOAP out to http://127.0.0.1/axl", "pwd = *****"}, entries.Select(Function(e) e.Title))
            Dim text = System.IO.File.ReadAllText(file)
            ' Inside the SOAP text the element keeps its prefix, and only its content is masked.
            Assert.Contains("<ns:password>*****</ns:password>", text)
            Assert.DoesNotContain("s3cret", text)
        End Sub
    End Class
End Namespace
