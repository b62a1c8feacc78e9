' Wraps a Date parsed from text and chooses how to parse it from the input. A given format is
' parsed exactly, a string that begins like yyyy-MM-dd is read with invariant rules, and anything
' else uses culture rules. FromString is the only way to build one, through the private
' constructor and LoadString. fixDateTime runs after every parse, so the stored value never keeps
' a Utc kind.
Imports System.Globalization
Imports Sysavia.Common.Logging
Public Class DateTimeInvariant
    Private _logger As AdvancedLogger

    ''' <summary>
    ''' Returns Nothing without parsing when dateString equals String.Empty. Errors from Date.Parse
    ''' or ParseExact are not caught here and reach the caller.
    ''' </summary>
    Public Shared Function FromString(dateString As String, logger As AdvancedLogger, Optional format As String = Nothing, Optional ci As CultureInfo = Nothing) As DateTimeInvariant
        Dim dtInv As DateTimeInvariant = Nothing
        If Not Nullable.Equals(dateString, String.Empty) Then
            dtInv = New DateTimeInvariant(logger)
            dtInv.LoadString(dateString, format, ci)
        End If
        Return dtInv
    End Function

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
        ' A given format is exact; else an ISO string is read invariantly, any other in the given
        ' (or current) culture.
        If format IsNot Nothing Then
            _dateTime = Date.ParseExact(dateString, format, If(ci, CultureInfo.InvariantCulture), DateTimeStyles.RoundtripKind)
        ElseIf isInvariantDateString(dateString) Then
            _dateTime = Date.Parse(dateString, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
        Else
            _dateTime = Date.Parse(dateString, If(ci, CultureInfo.CurrentCulture), DateTimeStyles.RoundtripKind)
        End If
        fixDateTime()
    End Sub

    Public Overloads Function ToString(Optional format As String = "G") As String
        Return Value.ToString(format)
    End Function

    Private Function isInvariantDateString(dateString As String) As Boolean
        ' Only the start of the string is anchored, so a time or offset after the yyyy-MM-dd
        ' prefix still counts as invariant.
        Return Text.RegularExpressions.Regex.IsMatch(dateString, "^\d{4}-\d{2}-\d{2}")
    End Function

    Private Sub fixDateTime()
        ' A string holding a UTC time ("...Z") is kept as the local time it stands for.
        If _dateTime.Kind = DateTimeKind.Utc Then _dateTime = _dateTime.ToLocalTime()
    End Sub

End Class
