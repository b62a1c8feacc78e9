' Adapts task manager notifications to a single output delegate. Only cancellations and logged
' events reach it, each tagged with its task id, while the other viewer callbacks do nothing.
Namespace Threading

Public Class ParallelTaskLogViewer
    Implements IParallelTaskViewer

    ' Fields
    Private _logOutput As Action(Of LogEventType, Integer, String, Object)
    Private _globalTaskHeader As String

    ' Constructor
    Public Sub New(ByVal logOutput As Action(Of LogEventType, Integer, String, Object), Optional globalTaskHeader As String = "[Global]")
        ' The delegate is stored as given and invoked on every cancel or logged event, so a
        ' Nothing delegate fails only at that first call.
        Me._logOutput = logOutput
        Me._globalTaskHeader = globalTaskHeader
    End Sub

    ' Methods
    Public Sub OnAttached() Implements IParallelTaskViewer.OnAttached
    End Sub

    Public Sub OnDetached() Implements IParallelTaskViewer.OnDetached
    End Sub

    Public Sub OnTaskAdded(taskID As Integer) Implements IParallelTaskViewer.OnTaskAdded
    End Sub

    Public Sub OnTaskCanceled(taskID As Integer) Implements IParallelTaskViewer.OnTaskCanceled
        ' The manager calls this once per canceled task and again with -1 when the whole group is
        ' canceled. A global cancel therefore writes one warning per task, plus one for -1.
        Me._logOutput(LogEventType.Warning, taskID, "Task Cancelation Notice Recieved.", Nothing)
    End Sub

    Public Sub OnTaskCompleted(taskID As Integer) Implements IParallelTaskViewer.OnTaskCompleted
    End Sub

    Public Sub OnTaskEventLogged(taskID As Integer, logEvent As ParallelTaskLogEventArgs) Implements IParallelTaskViewer.OnTaskEventLogged
        ' Events from the manager's global logger arrive here with taskID -1.
        Me._logOutput(logEvent.LogEventType, taskID, logEvent.Message, logEvent.Data)
    End Sub

    Public Sub OnTaskFaulted(taskID As Integer, exception As Exception) Implements IParallelTaskViewer.OnTaskFaulted
    End Sub

    Public Sub OnTaskProgress(taskID As Integer, progress As ParallelTaskProgressEventArgs) Implements IParallelTaskViewer.OnTaskProgress
    End Sub

    Public Sub OnTasksCleared() Implements IParallelTaskViewer.OnTasksCleared
    End Sub

    Public Sub OnTaskStarted(taskID As Integer) Implements IParallelTaskViewer.OnTaskStarted
    End Sub

    ' Properties
    Public Property TaskManager As ParallelTaskManager Implements IParallelTaskViewer.TaskManager
End Class

End Namespace
