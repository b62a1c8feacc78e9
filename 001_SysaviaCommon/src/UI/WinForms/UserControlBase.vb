' A user control base that holds an AdvancedLogger and a suppression flag for ILoggerHost;
' SILogger only stores and returns the logger, and nothing shown reads LoggerSuppressed.
Imports Sysavia.Common.Logging

Namespace UI.WinForms
Public Class UserControlBase
    Inherits UserControl
    Implements ILoggerHost

    Private _logger As AdvancedLogger

    Public Property LoggerSuppressed As Boolean Implements ILoggerHost.LoggerSuppressed

    Public Property SILogger As AdvancedLogger Implements ILoggerHost.SILogger
        Get
            Return _logger
        End Get
        Set(value As AdvancedLogger)
            _logger = value
        End Set
    End Property

End Class
End Namespace
