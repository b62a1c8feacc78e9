' Deletes every file directly inside a directory and leaves its subdirectories untouched.
Imports System.IO
Imports Gurock.SmartInspect

Public Class IOHelpers

    Public Shared Sub ClearDirectory(ByVal rootPath As String)
        Dim dir As IO.DirectoryInfo = New IO.DirectoryInfo(rootPath)

        For Each fil As IO.FileInfo In dir.GetFiles()
            fil.Delete()
        Next

    End Sub


End Class
