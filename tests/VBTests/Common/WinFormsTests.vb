Imports System.Windows.Forms
Imports Sysavia.Common.Logging
Imports Sysavia.Common.UI
Imports Sysavia.Common.UI.WinForms
Imports Xunit

Namespace CommonTests

    ' WinForms controls (run under Xvfb).
    Public Class WinFormsTests

        Private ReadOnly logger As New AdvancedLogger("CommonTests")

        <Fact>
        Public Async Function AsyncVisualizer_CompletesAndFaults() As Task
            ' With AutoInstall off, creating the Panel installs no WinForms synchronization
            ' context. The awaits below then resume without a message loop, which the test does
            ' not run.
            WindowsFormsSynchronizationContext.AutoInstall = False
            Using panel As New Panel()
                ' AsAsyncVisualizer places the visualizer inside the panel with a label showing
                ' "Working", as the last asserts check.
                Dim av = panel.AsAsyncVisualizer(Of Integer)(logger, Nothing, "Working")
                Dim events As New List(Of String)
                AddHandler av.ActionStarted, Sub(s) events.Add("started")
                AddHandler av.ActionCompleted, Sub(r) events.Add("completed " & r)
                AddHandler av.ActionFinalized, Sub(s) events.Add("finalized")
                AddHandler av.ActionFaulted, Sub(s, ex) events.Add("faulted " & ex.Message)

                ' A fault in the action is not rethrown. DoAsync returns the Integer default 0 and
                ' raises ActionFaulted instead.
                Assert.Equal(42, Await av.DoAsync(Function() 42))
                Assert.Equal(0, Await av.DoAsync(Function() As Integer
                                                      Throw New InvalidOperationException("boom")
                                                  End Function))
                ' ActionFinalized follows a success but, in this sequence, not the fault.
                Assert.Equal({"started", "completed 42", "finalized", "started", "faulted boom"}, events)
                Assert.Same(av, panel.Controls(0))
                Assert.Equal("Working", DirectCast(av, Control).Controls.OfType(Of Label)().Single().Text)
            End Using
        End Function

        <Fact>
        Public Sub ComboItem_Extracted()
            ' ComboItem shows its text and gives back the wrapped value through ExtractObject.
            ' Asking for the wrong type throws ArgumentException.
            Dim item = ComboItem.Create(7, "seven")
            Assert.Equal("seven", item.ToString())
            Assert.Equal(7, ComboItem.ExtractObject(Of Integer)(item))
            Assert.Throws(Of ArgumentException)(Function() ComboItem.ExtractObject(Of String)(item, logger))
        End Sub
    End Class
End Namespace
