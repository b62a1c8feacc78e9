' Pairs a method name with its own Stopwatch for timing a call.
Namespace Logging
Public Class MethodCallInfo
    Private _MethodName As String
    Private _stopWatch As Stopwatch

    Public Property MethodName As String
        Get
            Return _MethodName
        End Get
        Set(value As String)
            _MethodName = value
        End Set
    End Property

    Public ReadOnly Property StopWatch As Stopwatch
        Get
            Return _stopWatch
        End Get
    End Property

    Public Sub New(methodName As String)
        ' A Nothing name becomes "n.a."; the Stopwatch is created stopped, so callers must start
        ' it.
        _MethodName = If(methodName, "n.a.")
        _stopWatch = New Stopwatch
    End Sub

End Class
End Namespace
