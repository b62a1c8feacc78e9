Imports System.Runtime.CompilerServices
Imports Sysavia.Common.Logging

Namespace UI.WinForms

Public Module UIActionInvoker
    ''' <summary>
    ''' Runs action on the control's UI thread: directly when already on it, else through Invoke,
    ''' which waits for it.
    ''' </summary>
    <Extension>
    Public Sub InvokeAction(control As Control, action As Action)
        If control.InvokeRequired Then control.Invoke(action) Else action()
    End Sub
End Module
End Namespace
