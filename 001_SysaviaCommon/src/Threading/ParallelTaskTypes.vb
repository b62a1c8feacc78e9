Imports System.Threading

Namespace Threading

''' <summary>Kind of an event a task logs through its ParallelTaskEventLogger.</summary>
Public Enum LogEventType
    Info
    Warning
    [Error]
End Enum

''' <summary>A task registered in a ParallelTaskManager, with its name, event logger and cancellation.</summary>
Public Class ParallelTaskInfo
    Public ReadOnly Property Task As Task
    Public ReadOnly Property Name As String
    Public ReadOnly Property EventLogger As ParallelTaskEventLogger
    Public ReadOnly Property Cancellation As CancellationTokenSource

    Public Sub New(task As Task, name As String, eventLogger As ParallelTaskEventLogger, cancellation As CancellationTokenSource)
        Me.Task = task
        Me.Name = name
        Me.EventLogger = eventLogger
        Me.Cancellation = cancellation
    End Sub
End Class

''' <summary>
''' What a running task's action receives: its id, the logger for its events and progress, and the
''' token that ParallelTaskManager.Cancel sets.
''' </summary>
Public Class ParallelTaskContext
    Public ReadOnly Property TaskID As Integer
    Public ReadOnly Property EventLogger As ParallelTaskEventLogger
    Public ReadOnly Property CancellationToken As CancellationToken

    Public Sub New(taskID As Integer, eventLogger As ParallelTaskEventLogger, cancellationToken As CancellationToken)
        Me.TaskID = taskID
        Me.EventLogger = eventLogger
        Me.CancellationToken = cancellationToken
    End Sub
End Class

''' <summary>Notified by a ParallelTaskManager of what happens to its tasks.</summary>
Public Interface IParallelTaskViewer
    Property TaskManager As ParallelTaskManager
    Sub OnAttached()
    Sub OnDetached()
    Sub OnTaskAdded(taskID As Integer)
    Sub OnTaskStarted(taskID As Integer)
    Sub OnTaskCanceled(taskID As Integer)
    Sub OnTaskCompleted(taskID As Integer)
    Sub OnTaskFaulted(taskID As Integer, exception As Exception)
    Sub OnTaskEventLogged(taskID As Integer, logEvent As ParallelTaskLogEventArgs)
    Sub OnTaskProgress(taskID As Integer, progress As ParallelTaskProgressEventArgs)
    Sub OnTasksCleared()
End Interface

''' <summary>Raised by WaitForCompletion when tasks of the group faulted or were canceled.</summary>
Public Class ParallelTaskGroupException
    Inherits Exception
    Public ReadOnly Property FaultedTasks As IEnumerable(Of ParallelTaskInfo)
    Public ReadOnly Property CanceledTasks As IEnumerable(Of ParallelTaskInfo)
    Public ReadOnly Property IncompleteTasks As IEnumerable(Of ParallelTaskInfo)
        Get
            Return FaultedTasks.Concat(CanceledTasks)
        End Get
    End Property

    Public Sub New(message As String, faulted As IEnumerable(Of ParallelTaskInfo), canceled As IEnumerable(Of ParallelTaskInfo))
        MyBase.New(message)
        FaultedTasks = faulted.ToList
        CanceledTasks = canceled.ToList
    End Sub
End Class

End Namespace
