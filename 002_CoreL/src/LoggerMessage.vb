Imports Sysavia.Common.Logging

''' <summary>
''' A titled message written to the logger line by line: the title when it is created, then each
''' added line.
''' </summary>
Public Class LoggerMessage

    Private ReadOnly _logger As AdvancedLogger

    Public Sub New(ByVal title As String, ByVal logger As AdvancedLogger)
        Me._logger = logger
        Me._logger.Info(title)
    End Sub

    Public Sub AddLine(ByVal line As String)
        Me._logger.Info("  " & line)
    End Sub

End Class
