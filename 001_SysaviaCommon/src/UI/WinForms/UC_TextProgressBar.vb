' Places a label and a progress bar on the logging user control base and exposes both only to
' subclasses.
Imports Sysavia.Common.UI.Winforms

Namespace UI.WinForms
Public Class UC_TextProgressBar
    Inherits UserControlBase

    Protected ReadOnly Property TextLabel As Label
        Get
            Return Label1
        End Get
    End Property

    Protected ReadOnly Property ProgressBar As ProgressBar
        Get
            Return ProgressBar1
        End Get
    End Property
End Class
End Namespace
