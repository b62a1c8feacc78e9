''' <summary>
''' Comparisons that ignore the sub-second part of both values.
''' </summary>
Public Class DateFuncs
    Public Shared Function trimMilliseconds(ByVal dateTime As DateTime) As DateTime
        ' Rebuilds from date and whole seconds: 10:15:30.999 becomes 10:15:30, so it equals
        ' 10:15:30.001.
        trimMilliseconds = DateSerial(dateTime.Year, dateTime.Month, dateTime.Day) + TimeSerial(dateTime.Hour, dateTime.Minute, dateTime.Second).TimeOfDay
    End Function
    ''' <summary>
    ''' Truncation, not rounding, decides equality: 10:15:30.999 and 10:15:31.000 are unequal though
    ''' only a millisecond apart.
    ''' </summary>
    Public Shared Function Equal(ByVal dateTime1 As DateTime, ByVal dateTime2 As DateTime) As Boolean
        Return (trimMilliseconds(dateTime1) = trimMilliseconds(dateTime2))
    End Function
    ''' <summary>
    ''' Always the negation of Equal for the same pair.
    ''' </summary>
    Public Shared Function Unequal(ByVal dateTime1 As DateTime, ByVal dateTime2 As DateTime) As Boolean
        Return (trimMilliseconds(dateTime1) <> trimMilliseconds(dateTime2))
    End Function

    ''' <summary>
    ''' True only when the whole-second parts differ, so 10:15:30.900 is not after 10:15:30.100 and
    ''' Equal holds instead.
    ''' </summary>
    Public Shared Function After(ByVal dateTime1 As DateTime, ByVal dateTime2 As DateTime) As Boolean
        Return (trimMilliseconds(dateTime1) > trimMilliseconds(dateTime2))
    End Function
    ''' <summary>
    ''' Before(a, b) gives the same answer as After(b, a).
    ''' </summary>
    Public Shared Function Before(ByVal dateTime1 As DateTime, ByVal dateTime2 As DateTime) As Boolean
        Return (trimMilliseconds(dateTime1) < trimMilliseconds(dateTime2))
    End Function
End Class
