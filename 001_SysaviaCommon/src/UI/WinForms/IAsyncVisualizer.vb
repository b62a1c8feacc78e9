Imports Sysavia.Common.Logging

Namespace UI.WinForms
''' <summary>
''' Runs an action off the UI thread while showing progress, reporting its start, failure and end.
''' </summary>
Public Interface IAsyncVisualizer
    Property InProgressText As String
    Property IgnoredExceptionTypes As IEnumerable(Of Type)
    Event ActionStarted(sender As IAsyncVisualizer)
    Event ActionFinalized(sender As IAsyncVisualizer)
    Event ActionFaulted(sender As IAsyncVisualizer, ex As Exception)
    Event ActionCompleted(obj As Object)
    Function DoAsync(asyncProc As Action, Optional logVerbosity As LogVerbosity = LogVerbosity.EveryThing) As Task
End Interface

''' <summary>The typed visualizer: its action returns a T, handed to ActionCompleted.</summary>
Public Interface IAsyncVisualizer(Of T)
    Inherits IAsyncVisualizer
    Shadows Event ActionCompleted(obj As T)
    Overloads Function DoAsync(asyncProc As Func(Of T), Optional logVerbosity As LogVerbosity = LogVerbosity.EveryThing) As Task(Of T)
End Interface

''' <summary>Type argument for a visualizer whose action returns nothing.</summary>
Public Class NoParamClass
End Class
End Namespace
