Imports System.Collections.Concurrent
Imports Sysavia.Common.Logging
Imports Sysavia.Common.Threading
Imports Xunit

Namespace CommonTests

    ' C12: ParallelTaskManager with ParallelTaskLogViewer.
    Public Class ParallelTaskTests

        Private ReadOnly logger As New AdvancedLogger("CommonTests")
        Private ReadOnly lines As New ConcurrentQueue(Of String)

        Private Function Manager() As ParallelTaskManager
            Dim m As New ParallelTaskManager(logger)
            m.AddViewer(New ParallelTaskLogViewer(Sub(t, id, msg, data) lines.Enqueue($"{id} {t} {msg}")))
            Return m
        End Function

        Private Function Sorted() As String()
            Return lines.OrderBy(Function(l) l, StringComparer.Ordinal).ToArray()
        End Function

        <Fact>
        Public Sub Tasks_StartedOneCanceled_AllAwaited_ViewerLines()
            Dim m = Manager()
            Dim ids = Enumerable.Range(1, 3).Select(Function(n) m.AddNewTask(Sub(ctx) ctx.EventLogger.LogEvent(LogEventType.Info, "work " & ctx.TaskID), "task " & n)).ToList()
            Assert.Equal({1, 2, 3}, ids)
            m.StartAll()
            m.Cancel(2)
            m.WaitForCompletion()
            m.LogGlobalEvent(LogEventType.Info, "all done")

            Assert.True(m.Tasks.All(Function(t) t.Task.IsCompleted))
            Assert.Equal("task 2", m(2).Name)
            Assert.Equal({"-1 Info all done", "1 Info work 1", "2 Info work 2", "2 Warning Task Cancelation Notice Recieved.", "3 Info work 3"}, Sorted())
        End Sub

        <Fact>
        Public Sub CancelAll_NotifiesEveryTaskAndTheGroup()
            Dim m = Manager()
            m.AddNewTask(Sub(ctx)
                         End Sub)
            m.AddNewTask(Sub(ctx)
                         End Sub)
            m.CancelAllAsync().Wait()
            Assert.Equal({"-1 Warning Task Cancelation Notice Recieved.", "-1 Warning The global task group has been canceled.",
                          "1 Warning Task Cancelation Notice Recieved.", "2 Warning Task Cancelation Notice Recieved."}, Sorted())
        End Sub

        <Fact>
        Public Sub FaultedTask_RaisesGroupException_UnknownIdThrows()
            Dim m = Manager()
            Dim id = m.AddNewTask(Sub(ctx) Throw New InvalidOperationException("boom"))
            m.Start(id)
            Assert.Throws(Of AggregateException)(Sub() m(id).Task.Wait())
            Dim ex = Assert.Throws(Of ParallelTaskGroupException)(Sub() m.WaitForCompletion())
            Assert.Single(ex.FaultedTasks)
            Assert.Throws(Of KeyNotFoundException)(Sub() m.Start(99))
        End Sub

    End Class
End Namespace
