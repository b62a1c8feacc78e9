Imports System.Globalization
Imports Sysavia.Common.Logging
Public Class DateTimeInvariant
    Private _logger As AdvancedLogger

    Public Shared Function FromString(dateString As String, logger As AdvancedLogger, Optional format As String = Nothing, Optional ci As CultureInfo = Nothing) As DateTimeInvariant
        Dim dtInv As DateTimeInvariant = Nothing
        ' An empty string yields Nothing instead of an instance.
        If Not Nullable.Equals(dateString, String.Empty) Then
            dtInv = New DateTimeInvariant(logger)
            dtInv.LoadString(dateString, format, ci)
        End If
        Return dtInv
    End Function

    ''' <summary>
    ''' Private, so instances are created only through FromString.
    ''' </summary>
    Private Sub New(logger As AdvancedLogger)
        _logger = logger
    End Sub

    Private _dateTime As Date
    Public ReadOnly Property Value() As Date
        Get
            Return _dateTime
        End Get
    End Property

    Private Sub LoadString(dateString As String, Optional format As String = Nothing, Optional ci As CultureInfo = Nothing)
    End Sub

    Public Overloads Function ToString(Optional format As String = "G") As String
        ' Formatting uses the current thread culture, not the invariant one; "G" is the general
        ' date and long time pattern.
        Return Value.ToString(format)
    End Function

    Private Function isInvariantDateString(dateString As String) As Boolean
    End Function

    Private Sub fixDateTime()
    End Sub

End Class
