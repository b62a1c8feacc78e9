' Turns log and progress calls into events: a caller invokes LogEvent or ReportProgress, and any
' subscribed handlers receive the same arguments on the calling thread, with nothing happening if
' none are attached. The two EventArgs classes carry those values onward as objects.
Imports Sysavia.Common.Logging

Namespace Threading

Public Class ParallelTaskEventLogger
    ' Event Objects
    Event EventLogged(ByVal evtType As LogEventType, ByVal message As String, ByVal data As Object)
    Event ProgressReported(ByVal current As Integer, ByVal maximum As Integer)

    ' Methods
    Public Overridable Sub LogEvent(ByVal evtType As LogEventType, ByVal message As String, Optional data As Object = Nothing)
        RaiseEvent EventLogged(evtType, message, data)
    End Sub

    ''' <summary>
    ''' Raises the event with no range check, so a current above maximum, or a zero maximum, passes
    ''' through unchanged.
    ''' </summary>
    Public Overridable Sub ReportProgress(ByVal current As Integer, ByVal maximum As Integer)
        RaiseEvent ProgressReported(current, maximum)
    End Sub
End Class

Public Class ParallelTaskLogEventArgs
    Inherits EventArgs

    ' Properties
    Public Property LogEventType As LogEventType
    Public Property Message As String
    Public Property Data As Object
End Class

Public Class ParallelTaskProgressEventArgs
    Inherits EventArgs

    ' Properties
    Public Property Current As Integer
    Public Property Maximum As Integer
End Class

End Namespace
