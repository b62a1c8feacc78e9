Imports Gurock.SmartInspect
Imports Sysavia.Common.Logging
Imports Xunit

Namespace Logging
    Public Class LogContextTests
        ''' <summary>
        ''' Keeps only the titles of LeaveMethod entries, in the order they appear in the file.
        ''' </summary>
        Private Shared Function LeftMethods(file As String) As List(Of String)
            Return AdvancedLoggerTests.ReadEntries(file).OfType(Of LogEntry).
                Where(Function(e) e.LogEntryType = LogEntryType.LeaveMethod).Select(Function(e) e.Title).ToList
        End Function

        <Fact>
        Public Sub ContextsCloseTheirMethodsWithResults()
            Dim file = AdvancedLoggerTests.NewLogFile()
            Dim logger As New AdvancedLogger("ContextTests", file)

            ' LogResult closes the Sum context and returns 3. The title shows "three" from
            ' resultDescriber rather than the number.
            Dim sum = logger.LogMethod(Of Integer)("Sum", "1", "2").LogResult(3, resultDescriber:=Function(x) "three")
            ' LoggedBy passes the value through unchanged and logs a method named Name with no
            ' arguments.
            Dim name = "abc".LoggedBy(logger, "Name")
            ' Disposing each context writes its LeaveMethod; SetFaulted makes that title read
            ' "failed".
            Using ctx = logger.LogMethod("Scoped")
                ctx.LogString("inside")
            End Using
            Using ctx = logger.LogMethod("Broken")
                ctx.SetFaulted()
            End Using

            Assert.Equal(3, sum)
            Assert.Equal("abc", name)
            Dim left = LeftMethods(file)
            ' Four contexts give four leave entries, in the order they were closed.
            Assert.Equal(4, left.Count)
            Assert.StartsWith("Sum(1, 2) - returned three (", left(0))
            Assert.StartsWith("Name() (", left(1))
            Assert.StartsWith("Scoped() (", left(2))
            Assert.StartsWith("Broken() - failed (", left(3))
            ' A delegate to a Shared method has no target: its declaring type names it.
            Assert.Equal("ExecuteSilent Load-> System.String: IsNullOrEmpty ", New Func(Of String, Boolean)(AddressOf String.IsNullOrEmpty).GetActionName(LogVerbosity.method, "Load", True))
        End Sub

        <Fact>
        Public Sub HostLogsThroughItsLoggerUnlessSuppressed()
            Dim file = AdvancedLoggerTests.NewLogFile()
            ' The licence manager is an ILoggerHost that logs through the logger it was made with.
            Dim h As New CoreL.LicenseManager("HostTests", New AdvancedLogger("HostTests", file), Nothing, Nothing)

            ' Logging through a host adds its type name as a prefix, giving
            ' "LicenseManager.Run()".
            Using ctx = h.LogMethod("Run")
            End Using
            Assert.Equal(New List(Of Integer) From {1, 2}, New List(Of Integer) From {1, 2}.LoggedBy(h, "Items"))
            ' Once LoggerSuppressed is set, LogMethod returns Nothing and writes nothing, so only
            ' two leave entries remain.
            h.LoggerSuppressed = True
            Assert.Null(h.LogMethod("Hidden"))

            Dim left = LeftMethods(file)
            Assert.Equal(2, left.Count)
            Assert.StartsWith("LicenseManager.Run() (", left(0))
            Assert.StartsWith("LicenseManager.Items() (", left(1))
            ' ToLogFriendlyName writes a generic type in VB syntax, with the CLR name Int32 for
            ' the argument.
            Assert.Equal("List(Of Int32)", GetType(List(Of Integer)).ToLogFriendlyName)
        End Sub
    End Class
End Namespace
