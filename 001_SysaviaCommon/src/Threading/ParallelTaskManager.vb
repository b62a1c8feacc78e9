Imports System.Threading
Imports System.Threading.Tasks
Imports Sysavia.Common.Logging

Namespace Threading

''' <summary>
''' Allows to create one or more parallel tasks, watch their progress and expose the events
''' to external object(s)/viewer(s).
''' </summary>
Public Class ParallelTaskManager

    ' Static Declarations
    Public Shared Function IsGlobalTask(ByVal taskID As Integer) As Boolean
        ' Ids from AddNewTask start at 1, so only negative ids such as -1 mean the global group.
        Return (taskID < 0)
    End Function

    ' Fields
    Private _logger As AdvancedLogger
    Private _DesiredDoP As Integer 'specifies a preffered degree of parallelism [NOT IMPLEMENTED]
    Private _parallelTaskMap As Dictionary(Of Integer, ParallelTaskInfo) 'self-explanitory
    Private _viewers As List(Of IParallelTaskViewer) 'a list of viewer instances for which to notify their handler methods during event triggers

    ' For logging global task events:
    Private _globalEvtLogger As ParallelTaskEventLogger

    ' Constructor
    Public Sub New(ByVal logger As AdvancedLogger)
        Me._logger = logger
        Me._parallelTaskMap = New Dictionary(Of Integer, ParallelTaskInfo)()
        Me._viewers = New List(Of IParallelTaskViewer)()

        ' Setup the Global Event Logger
        Me._globalEvtLogger = New ParallelTaskEventLogger()
        AddHandler Me._globalEvtLogger.EventLogged, Sub(logType, msg, data) Me.OnTaskEventLogged(-1, New ParallelTaskLogEventArgs() With {.LogEventType = logType, .Message = msg, .Data = data})
    End Sub

    ' Methods
    Public Function AddNewTask(ByVal action As Action(Of ParallelTaskContext), Optional name As String = "Unnamed Task", Optional tag As Object = Nothing) As Integer
        'Create and register a new task with the current instance and return its ID
        Dim id As Integer = Me._parallelTaskMap.Count + 1
        ' This logger reaches the task through its context. Its events are forwarded to viewers
        ' under this task's id.
        Dim evtLoggerInstance = New ParallelTaskEventLogger()
        ' Cancel sets this token: a task not yet running never runs, and a running one sees it in
        ' its context.
        Dim cancellation = New CancellationTokenSource()

        'Setup a new task (it is started later by Start/StartAll):
        Dim newTask = New Task(Sub(state) action(DirectCast(state, ParallelTaskContext)), New ParallelTaskContext(id, evtLoggerInstance, cancellation.Token), cancellation.Token, TaskCreationOptions.LongRunning)

        ' Ids are Count + 1, so with three tasks the next id is 4. After ClearTasks the count is
        ' zero and ids restart at 1.
        Me._parallelTaskMap.Add(id, New ParallelTaskInfo(newTask, name, evtLoggerInstance, cancellation))

        'Setup the task callback hanlders:
        Me.OnTaskAdded(id)
        ' Handlers are attached before the task can be started, so no progress or log event is
        ' missed. The lambdas capture id, so events keep that id even after ClearTasks.
        AddHandler evtLoggerInstance.ProgressReported, Sub(current, max) Me.OnTaskProgressReported(id, New ParallelTaskProgressEventArgs() With {.Current = current, .Maximum = max})
        AddHandler evtLoggerInstance.EventLogged, Sub(logType, msg, data) Me.OnTaskEventLogged(id, New ParallelTaskLogEventArgs() With {.LogEventType = logType, .Message = msg, .Data = data})
        newTask.ContinueWith(Sub(t) If t.IsFaulted Then Me.OnTaskFaulted(id, t.Exception.InnerException) Else If Not t.IsCanceled Then Me.OnTaskCompleted(id))

        Return id
    End Function

    Public Sub StartAll()
        If (Me._parallelTaskMap.Count = 0) Then
            Return
        Else
            'parallel
            For Each x In Me._parallelTaskMap
                ' Task.Start throws InvalidOperationException for a task already started, so
                ' calling StartAll twice, or after Start, fails. A task canceled before it started
                ' is left out.
                If x.Value.Task.IsCanceled Then Continue For
                x.Value.Task.Start()
                Me.OnTaskStarted(x.Key)
            Next
        End If
    End Sub

    Public Sub Start(ByVal taskID As Integer)
        ' Throws KeyNotFoundException for an unknown id.
        Dim pti = Me(taskID)
        pti.Task.Start()
        Me.OnTaskStarted(taskID)
    End Sub

    Public Function CancelAllAsync() As Task
        Cancel(-1)
        Return Task.FromResult(0)
    End Function

    Public Sub Cancel(ByVal taskID As Integer)
        ' The global id -1 cancels every task, then the group; any other id cancels that task.
        Dim id = If(IsGlobalTask(taskID), 1, taskID)
        Do While (id <= Me._parallelTaskMap.Count AndAlso (IsGlobalTask(taskID) OrElse id = taskID))
            Me(id).Cancellation.Cancel()
            Me.OnTaskCanceled(id)
            id += 1
        Loop
        If IsGlobalTask(taskID) Then Me.OnTaskCanceled(taskID)
    End Sub

    'Blockers:
    Public Sub WaitForCompletion()
        Me.WaitForCompletion(Me._parallelTaskMap.Values)
    End Sub

    ''' <summary>
    ''' Faults and cancellations present before blocking raise ParallelTaskGroupException. Ones that
    ''' happen during Task.WaitAll surface as its AggregateException instead. A task never started
    ''' is not completed, so the wait blocks until something starts it. ptis is enumerated several
    ''' times, so it should be a stable collection.
    ''' </summary>
    Public Sub WaitForCompletion(ByVal ptis As IEnumerable(Of ParallelTaskInfo))
        ' Check for Exceptions
        If (ptis.Any(Function(x) x.Task.IsFaulted)) Then
            Throw New ParallelTaskGroupException("One or more tasks faulted, check the IncompleteTasks property for the list of Faulted Tasks.", ptis.Where(Function(x) x.Task.IsFaulted), ptis.Where(Function(x) x.Task.IsCanceled))
        End If

        ' Check for Cancellations
        If (ptis.Any(Function(x) x.Task.IsCanceled)) Then
            Throw New ParallelTaskGroupException("One or more tasks were canceled before their completion.", ptis.Where(Function(x) x.Task.IsFaulted), ptis.Where(Function(x) x.Task.IsCanceled))
        End If

        ' Block on the Current set of (Incomplete) Tasks until they complete
        Task.WaitAll((From x In ptis Where Not x.Task.IsCompleted Select x.Task).ToArray())
    End Sub

    'Readonly Properties:
    Public ReadOnly Property Tasks As IEnumerable(Of ParallelTaskInfo)
        Get
            ' Live view of the map, so enumerating it while tasks are added or cleared throws.
            Return Me._parallelTaskMap.Values
        End Get
    End Property

    Public Property DesiredDoP As Integer
        Get
            Return Me._DesiredDoP
        End Get
        Set(value As Integer)
            Me._DesiredDoP = value

            Throw New NotImplementedException(Me.GetType().FullName & ".DesiredDoP is not yet implemented.")
        End Set
    End Property

    Private Function getTaskByID(ByVal id As Integer) As ParallelTaskInfo
        ' Nothing for an id that is not in the map.
        Dim pti As ParallelTaskInfo = Nothing
        Me._parallelTaskMap.TryGetValue(id, pti)
        Return pti
    End Function

    Default Public ReadOnly Property Item(ByVal id As Integer) As ParallelTaskInfo
        Get
            Return Me._parallelTaskMap.Item(id)
        End Get
    End Property

    'Administrative:
    Public Sub ClearTasks()
        ' Tasks are only dropped from the map, not canceled or awaited. Running ones keep raising
        ' events to viewers under ids that new tasks may reuse.
        Me._parallelTaskMap.Clear()
        Me.OnTasksCleared()
    End Sub

    'Configuration:    
    Public Sub AddViewer(ByVal viewer As IParallelTaskViewer)
        ' Adding the same viewer twice is ignored, so it is notified once per event.
        If (Me._viewers.Contains(viewer)) Then Return
        Me._viewers.Add(viewer)
        viewer.OnAttached()
    End Sub

    Public Sub RemoveViewer(ByVal viewer As IParallelTaskViewer)
        If (Not Me._viewers.Contains(viewer)) Then Return
        ' OnDetached runs while the viewer is still in the list.
        viewer.OnDetached()
        Me._viewers.Remove(viewer)
    End Sub

    'Callbacks:
    Private Sub OnTaskAdded(ByVal taskID As Integer)
        ' These callbacks iterate _viewers with For Each. A viewer that adds or removes viewers
        ' from within a callback causes an InvalidOperationException.
        For Each x In Me._viewers
            x.OnTaskAdded(taskID)
        Next
    End Sub

    Private Sub OnTasksCleared()
        For Each x In Me._viewers
            x.OnTasksCleared()
        Next
    End Sub

    Private Sub OnTaskStarted(ByVal taskID As Integer)
        For Each x In Me._viewers
            x.OnTaskStarted(taskID)
        Next
    End Sub

    Private Sub OnTaskCompleted(ByVal taskID As Integer)
        For Each x In Me._viewers
            x.OnTaskCompleted(taskID)
        Next
    End Sub

    Private Sub OnTaskCanceled(ByVal taskID As Integer)
        ' Call the Viewer Handler
        For Each x In Me._viewers
            x.OnTaskCanceled(taskID)
        Next

        ' Call the Internal Cancel Handler, if there is one
        If (ParallelTaskManager.IsGlobalTask(taskID)) Then
            Me._globalEvtLogger.LogEvent(LogEventType.Warning, "The global task group has been canceled.")
        End If
    End Sub

    Private Sub OnTaskFaulted(ByVal taskID As Integer, ByVal exception As Exception)
        For Each x In Me._viewers
            x.OnTaskFaulted(taskID, exception)
        Next
    End Sub

    Private Sub OnTaskEventLogged(ByVal taskID As Integer, ByVal logEvent As ParallelTaskLogEventArgs)
        For Each x In Me._viewers
            x.OnTaskEventLogged(taskID, logEvent)
        Next
    End Sub

    Private Sub OnTaskProgressReported(ByVal taskID As Integer, ByVal progress As ParallelTaskProgressEventArgs)
        For Each x In Me._viewers
            x.OnTaskProgress(taskID, progress)
        Next
    End Sub

    'Miscellaneous Methods:
    Public Sub LogGlobalEvent(ByVal evtType As LogEventType, ByVal message As String)
        Me._globalEvtLogger.LogEvent(evtType, message)
    End Sub
End Class

End Namespace
