Imports Sysavia.Common
Imports Sysavia.Common.Logging
Imports Xunit

Namespace CommonTests

    ' Impersonate and NetDrive call Windows DLLs, absent here; what runs without them.
    Public Class NetDriveTests

        Private ReadOnly logger As New AdvancedLogger("CommonTests")

        <Fact>
        Public Sub DriveLetters_FreeOnesFound()
            Dim letter As Char
            ' Here "E:\" is a folder of that name in the current folder: E counts as taken.
            IO.Directory.CreateDirectory("E:\")
            Try
                Assert.True(NetDrive.DriveLetter_GetFirstNotUsed(letter, logger))
                Assert.Equal("F"c, letter)
            Finally
                IO.Directory.Move("E:\", "E_taken") ' Mono deletes it only under a plain name
                IO.Directory.Delete("E_taken")
            End Try
            Assert.True(NetDrive.DriveLetter_IsFree("Q:\", logger))
            Assert.False(NetDrive.DriveLetter_IsFree(IO.Path.GetTempPath(), logger))
        End Sub

        <Fact>
        Public Sub Connect_WithoutWindowsDlls_ReportsFailure()
            Dim msg As String = "unchanged"
            Assert.False(NetDrive.ConnectAndTest("\\127.0.0.1\share\", "Q:", "u", "p$", msg, logger)) ' a final backslash is refused
            Assert.False(NetDrive.ConnectAndTest("\\127.0.0.1\share", "Q:", "u", "p$", msg, logger))
            Assert.False(NetDrive.Connect("\\127.0.0.1\share\", "Q:", "u", "p$", msg, logger))
            Assert.Equal("unchanged", msg)
            Assert.ThrowsAny(Of Exception)(Function() New Impersonate().impersonateValidUser("u", "", "p"))
        End Sub
    End Class
End Namespace
