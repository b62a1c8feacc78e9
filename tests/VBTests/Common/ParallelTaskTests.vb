Imports System.Collections.Concurrent
Imports Sysavia.Common.Logging
Imports Sysavia.Common.Threading
Imports Xunit

Namespace CommonTests

    ' ParallelTaskManager with ParallelTaskLogViewer.
    Public Class ParallelTaskTests

        ''' <summary>
        ''' Viewer callbacks arrive from the task threads at the same time, so the lines are
        ''' collected in a concurrent queue.
        ''' </summary>
        Private ReadOnly logger As New AdvancedLogger("CommonTests")
        Private ReadOnly lines As New ConcurrentQueue(Of String)

        ''' <summary>
        ''' Each manager gets a log viewer that writes one line per event, in the form "id type
        ''' message", into lines.
        ''' </summary>
        Private Function Manager() As ParallelTaskManager
            Dim m As New ParallelTaskManager(logger)
            m.AddViewer(New ParallelTaskLogViewer(Sub(t, id, msg, data) lines.Enqueue($"{id} {t} {msg}")))
            Return m
        End Function

        ''' <summary>
        ''' Tasks finish in any order, so the lines are sorted ordinally before comparison; "-1"
        ''' sorts first because '-' comes before the digits.
        ''' </summary>
        Private Function Sorted() As String()
            Return lines.OrderBy(Function(l) l, StringComparer.Ordinal).ToArray()
        End Function

        <Fact>
        Public Sub Tasks_OneCanceled_OthersStartedAndAwaited_ViewerLines()
            Dim m = Manager()
            ' AddNewTask hands out IDs from 1 in the order the tasks are added. Each body logs
            ' "work" and its own ID through the context's EventLogger.
            Dim ids = Enumerable.Range(1, 3).Select(Function(n) m.AddNewTask(Sub(ctx) ctx.EventLogger.LogEvent(LogEventType.Info, "work " & ctx.TaskID), "task " & n)).ToList()
            Assert.Equal({1, 2, 3}, ids)
            ' Task 2 is canceled before StartAll, so its body never runs and no "work 2" line
            ' appears.
            m.Cancel(2)
            m.StartAll()
            ' Waiting on the whole group throws and names the canceled task. Waiting on only tasks
            ' 1 and 3, passed as entries, succeeds.
            Dim ex = Assert.Throws(Of ParallelTaskGroupException)(Sub() m.WaitForCompletion())
            Assert.Equal("task 2", ex.CanceledTasks.Single().Name)
            m.WaitForCompletion({m(1), m(3)})
            ' A global event is logged under task ID -1.
            m.LogGlobalEvent(LogEventType.Info, "all done")

            ' In place of its work line, the canceled task logs a Warning cancellation notice.
            Assert.Equal({"-1 Info all done", "1 Info work 1", "2 Warning Task Cancelation Notice Recieved.", "3 Info work 3"}, Sorted())
        End Sub

        ''' <summary>Records what the manager tells its viewers of each task.</summary>
        Private Class RecordingViewer
            Implements IParallelTaskViewer
            ''' <summary>
            ''' Only start, cancel, completion and fault notices are recorded; the other callbacks
            ''' do nothing.
            ''' </summary>
            Public ReadOnly Seen As New ConcurrentQueue(Of String)
            Public Property TaskManager As ParallelTaskManager Implements IParallelTaskViewer.TaskManager
            Public Sub OnAttached() Implements IParallelTaskViewer.OnAttached
            End Sub
            Public Sub OnDetached() Implements IParallelTaskViewer.OnDetached
            End Sub
            Public Sub OnTaskAdded(taskID As Integer) Implements IParallelTaskViewer.OnTaskAdded
            End Sub
            Public Sub OnTaskStarted(taskID As Integer) Implements IParallelTaskViewer.OnTaskStarted
                Seen.Enqueue($"{taskID} started")
            End Sub
            Public Sub OnTaskCanceled(taskID As Integer) Implements IParallelTaskViewer.OnTaskCanceled
                Seen.Enqueue($"{taskID} canceled")
            End Sub
            Public Sub OnTaskCompleted(taskID As Integer) Implements IParallelTaskViewer.OnTaskCompleted
                Seen.Enqueue($"{taskID} completed")
            End Sub
            Public Sub OnTaskFaulted(taskID As Integer, exception As Exception) Implements IParallelTaskViewer.OnTaskFaulted
                ' The exception message is included, so the test can tell which fault reached the
                ' viewer.
                Seen.Enqueue($"{taskID} faulted {exception.Message}")
            End Sub
            Public Sub OnTaskEventLogged(taskID As Integer, logEvent As ParallelTaskLogEventArgs) Implements IParallelTaskViewer.OnTaskEventLogged
            End Sub
            Public Sub OnTaskProgress(taskID As Integer, progress As ParallelTaskProgressEventArgs) Implements IParallelTaskViewer.OnTaskProgress
            End Sub
            Public Sub OnTasksCleared() Implements IParallelTaskViewer.OnTasksCleared
            End Sub
        End Class

        <Fact>
        Public Sub Viewers_AreToldOfStartsEndsAndFaults_ARunningTaskIsStopped()
            Dim m As New ParallelTaskManager(logger)
            Dim viewer As New RecordingViewer
            m.AddViewer(viewer)
            ' Task 1 does nothing and task 2 throws. Task 3 blocks on its token for up to 10
            ' seconds, so only cancellation ends it early.
            m.AddNewTask(Sub(ctx)
                         End Sub)
            m.AddNewTask(Sub(ctx) Throw New InvalidOperationException("boom"))
            Dim running = m.AddNewTask(Sub(ctx)
                                           ' WaitOne returns once cancellation is signaled.
                                           ' ThrowIfCancellationRequested then throws
                                           ' OperationCanceledException, which ends the Task as
                                           ' Canceled rather than completed.
                                           ctx.CancellationToken.WaitHandle.WaitOne(10000)
                                           ctx.CancellationToken.ThrowIfCancellationRequested()
                                       End Sub)
            m.StartAll()
            ' Cancel comes after StartAll, so task 3 is already running and has to stop from
            ' inside its body.
            m.Cancel(running)

            ' Waiting on a canceled Task throws AggregateException.
            Assert.Throws(Of AggregateException)(Sub() m(running).Task.Wait(10000))
            Assert.True(m(running).Task.IsCanceled)
            ' Viewer notices can arrive after the Task's Wait returns, so the test spins until six
            ' entries are in or 5 seconds pass.
            Threading.SpinWait.SpinUntil(Function() viewer.Seen.Count >= 6, 5000)
            ' Sorted ordinally, each task shows one start and exactly one way of ending.
            Assert.Equal({"1 completed", "1 started", "2 faulted boom", "2 started", "3 canceled", "3 started"}, viewer.Seen.OrderBy(Function(l) l, StringComparer.Ordinal))
        End Sub

        <Fact>
        Public Sub CancelAll_NotifiesEveryTaskAndTheGroup()
            Dim m = Manager()
            m.AddNewTask(Sub(ctx)
                         End Sub)
            m.AddNewTask(Sub(ctx)
                         End Sub)
            ' Neither task was started. Cancelling all makes each task log the notice, and the
            ' group under -1 logs both the notice and the group-canceled warning.
            m.CancelAllAsync().Wait()
            Assert.Equal({"-1 Warning Task Cancelation Notice Recieved.", "-1 Warning The global task group has been canceled.",
                          "1 Warning Task Cancelation Notice Recieved.", "2 Warning Task Cancelation Notice Recieved."}, Sorted())
        End Sub

        <Fact>
        Public Sub FaultedTask_RaisesGroupException_UnknownIdThrows()
            Dim m = Manager()
            Dim id = m.AddNewTask(Sub(ctx) Throw New InvalidOperationException("boom"))
            ' Only this task is started. Wait rethrows its exception wrapped in
            ' AggregateException.
            m.Start(id)
            Assert.Throws(Of AggregateException)(Sub() m(id).Task.Wait())
            ' The group wait reports that task in FaultedTasks. Starting an ID that was never
            ' added throws KeyNotFoundException.
            Dim ex = Assert.Throws(Of ParallelTaskGroupException)(Sub() m.WaitForCompletion())
            Assert.Single(ex.FaultedTasks)
            Assert.Throws(Of KeyNotFoundException)(Sub() m.Start(99))
        End Sub

    End Class
End Namespace
