Imports System.IO
Imports Gurock.SmartInspect
Imports Sysavia.Common.Logging
Imports Xunit

Namespace Logging
    Public Class SmartInspectLogFileTests
        <Fact>
        Public Sub ErrorsAreReadBackFromTheLog()
            ' The sample session has one Error call and one logged exception, which are the two
            ' errors expected.
            Dim file = AdvancedLoggerTests.WriteSampleLog()
            Dim err As String = ""

            ' ReadToErrorsList gives one text per Error entry, in file order, each with a "Title:
            ' " line.
            Dim errors = SmartInspectLogFile.ReadToErrorsList(file, err, Nothing)
            Assert.Equal("", err)
            Assert.Equal(2, errors.Count)
            Assert.Contains("Title: order rejected", errors(0))
            Assert.Contains("Title: InvalidOperationException: no stock", errors(1))

            Dim count As Integer
            ' GetHTMLErrorsList returns the number of errors through count and includes that
            ' number in the HTML.
            Dim html = SmartInspectLogFile.GetHTMLErrorsList(file, New AdvancedLogger("ReaderTests", AdvancedLoggerTests.NewLogFile()), count, err)
            Assert.Equal("", err)
            Assert.Equal(2, count)
            Assert.Contains("2 error(s) found", html)
            Assert.Contains("no stock", html)
        End Sub

        <Fact>
        Public Sub AnEntryOfAnUnknownViewerIsSkippedWhole()
            Dim file = AdvancedLoggerTests.NewLogFile()
            Dim logger As New AdvancedLogger("ReaderTests", file)
            ' The entry is written with a ViewerId value the reader does not handle. It must skip
            ' that entry whole and still read the next one.
            logger.currentSession.LogCustomText("odd viewer", "some data", LogEntryType.Message, CType(999, ViewerId))
            logger.Error("after it")
            Dim err As String = ""

            Dim errors = SmartInspectLogFile.ReadToErrorsList(file, err, Nothing)
            Assert.Equal("", err)
            Assert.Contains("Title: after it", errors.Single())
        End Sub

        <Fact>
        Public Sub AFileThatIsNotALogIsRefused()
            Dim file = AdvancedLoggerTests.NewLogFile()
            System.IO.File.WriteAllText(file, "plain text, not a log file")
            Dim err As String = ""

            ' A file that is not a log gives Nothing, plus an error message that names the file.
            Assert.Null(SmartInspectLogFile.ReadToErrorsList(file, err, Nothing))
            Assert.Equal(Path.GetFileName(file) & " invalid SmartInspect log file", err)
        End Sub
    End Class
End Namespace
