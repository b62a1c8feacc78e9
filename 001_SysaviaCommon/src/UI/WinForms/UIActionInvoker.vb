Imports System.Runtime.CompilerServices
Imports Sysavia.Common.Logging

Namespace UI.WinForms

Public Module UIActionInvoker

End Module
End Namespace
