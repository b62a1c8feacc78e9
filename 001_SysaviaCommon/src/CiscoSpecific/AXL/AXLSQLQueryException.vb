' Exception carrying a message and an integer record index; the index is kept privately, and
' Message returns the base text plus a period, so "Bad row" reads "Bad row.".
Namespace CiscoSpecific.AXL
    Public Class AXLSQLQueryException
        Inherits Exception

        Private recordIndex As Integer
        Public Sub New(ByVal recordIndex As Integer, ByVal message As String)
            MyBase.New(message)
            Me.recordIndex = recordIndex
        End Sub

        Public Overrides ReadOnly Property Message As String
            Get
                Return String.Format("{0}.", MyBase.Message)

            End Get
        End Property

    End Class
End Namespace
