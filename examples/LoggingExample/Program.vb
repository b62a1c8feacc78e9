Imports System.IO
Imports Sysavia.Common.Logging

' 001 logging: an AdvancedLogger writes a few logged calls, one of which fails, to a SmartInspect
' log file (through the stubs/SmartInspect stand-in); SmartInspectLogFile then reads the errors back.
Module Program

    Function Divide(logger As AdvancedLogger, a As Integer, b As Integer) As Integer
        ' Using disposes the context on every return path, including the one through the Catch.
        Using ctx = logger.LogMethod(Of Integer)("Divide", a.ToString, b.ToString)
            Try
                ' Integer division: 10 \ 2 gives 5. With b = 0 it throws before LogResult runs, so
                ' control goes to the Catch.
                Return ctx.LogResult(a \ b, resultDescriber:=Function(x) x.ToString)
            Catch ex As DivideByZeroException
                ctx.SetFaulted()
                ctx.LogException(ex)
                ' Returning 0 lets Main print "7 / 0 = 0" instead of stopping.
                Return 0
            End Try
        End Using
    End Function

    Sub Main()
        Dim logFile = Path.Combine(Path.GetTempPath, "LoggingExample.sil")
        ' Deleting first makes the packet and error counts below cover only this run. File.Delete
        ' does not throw when the file is absent.
        File.Delete(logFile)
        Dim logger As New AdvancedLogger("LoggingExample", logFile)

        logger.LogString("Connecting with user=admin password=secret")
        Console.WriteLine("10 / 2 = " & Divide(logger, 10, 2))
        Console.WriteLine("7 / 0 = " & Divide(logger, 7, 0))
        Console.WriteLine("Total: " & {3, 4, 5}.Sum.LoggedBy(logger, "Sum"))

        Dim err As String = ""
        Dim errors = SmartInspectLogFile.ReadToErrorsList(logFile, err, Nothing)
        Console.WriteLine()
        Console.WriteLine($"{logFile}: {SmartInspectLogFile.ReadPackets(logFile, err, Nothing).Count} packets, {errors.Count} error(s){err}")
        For Each e In errors
            Console.WriteLine(e)
        Next
    End Sub

End Module
