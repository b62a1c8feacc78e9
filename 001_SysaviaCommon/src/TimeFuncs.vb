Imports Gurock.SmartInspect
Imports System.Text.RegularExpressions
Imports System.IO

Public Class TimeFuncs
    Private Enum TimeSpanElement
        second
        minute
        hour
        day
    End Enum

#Region "Time_JobProgress"
    ' NE PAS SUPPRIMER Cette fonction est tres importante pour la conversion des temps en continu dans la classe methode et objets.

    Public Shared Function LocalTime(Optional t? As Date = Nothing) As String
        If Not t Is Nothing Then
            LocalTime = DateAdd(DateInterval.Second, TimeZone.CurrentTimeZone.GetUtcOffset(Now).TotalSeconds, CDate(t)).ToLocalTime
        Else
            LocalTime = DateAdd(DateInterval.Second, TimeZone.CurrentTimeZone.GetUtcOffset(Now).TotalSeconds, Now).ToLocalTime
        End If
    End Function

    ''' <summary>
    ''' prends un string YYYY-MM-DDTHH:MM:SS.N et retourne le temps en DELPHI
    ''' </summary>
    ''' <param name="t"></param>
    ''' <returns></returns>
    Public Shared Function Time_JobProgress(Optional t As Date = Nothing) As String
        ' A Date equal to Nothing (DateTime.MinValue) is treated as not given, and the current
        ' time is used.
        If t <> Nothing Then Return Format(t, "yyyy-MM-ddTHH:mm:ss.N")


        'SI TIME N'EST PAS DÉCLARÉ, LORS DE L'APPEL ON PREND L'HEURE QU'IL EST MAINTENANT
        Time_JobProgress = Format(Now, "yyyy-MM-ddTHH:mm:ss.N")
    End Function

#End Region

#Region "Exot"
    ''' <summary>
    ''' Gère tous les cas de figures possibles pour savoir si l'heure actuelle est strictement comprise dans l'intervalle de temps demandé.
    ''' </summary>
    ''' <param name="scheduledTimes"> IN: -2800 ou 2000-2400 ou 0000-0600,2000-2400 ou *</param>
    ''' <param name="beginTime">DELPHI UTC format, l'heure actuelle UTC à effectuer.</param>
    ''' <param name="endTime">DELPHI UTC format, l'heure voulue de tombée pour savoir si on y a accès ou pas, D'habitude c'est ThreadDataDelphi.STime.</param>
    ''' <returns></returns>
    Public Shared Function IsTimeInSpan(scheduledTimes As String, beginTime As Date, endTime As Date) As Boolean
        'Supporter les groupes multiples.
        Dim scheduledTimesSpliter = Split(scheduledTimes, ",")
        ' Each comma-separated range is checked in turn, and the first match returns True. Pieces
        ' without exactly one "-" are skipped.
        For i = 0 To scheduledTimesSpliter.Length - 1
            Dim splitRange As String = Trim(scheduledTimesSpliter(i))

            'supporter aussi le scheduled times asterix
            If splitRange = "*" Then Return True

            Dim splt = Split(splitRange, "-")
            If splt.Length <> 2 Then Continue For

            ' Each side is padded to four digits and cut, e.g. "20" gives 2000 and "0600" gives
            ' 600. An empty start means 0 and an empty end means 2400, so "-2800" covers the whole
            ' day. Non-numeric text makes CInt throw.
            Dim valBegin As Integer = If(splt(0) = "", 0, CInt(Left(splt(0) & "0000", 4)))
            Dim valEnd As Integer = If(splt(1) = "", 2400, CInt(Left(splt(1) & "0000", 4)))
            ' Only beginTime's hour and minute are compared, as an HHmm number, e.g. 21:05 gives
            ' 2105.
            Dim nowPeriod As Integer = CInt(beginTime.ToString("HHmm"))

            'Si c'est inversé, l'intervalle commence avant minuit et se termine après minuit.
            If valBegin > valEnd Then
                ' Range crossing midnight, e.g. "2000-0600": 2105 and 559 match, 600 does not.
                If nowPeriod >= valBegin OrElse nowPeriod < valEnd Then Return True
            Else
                ' The end is exclusive: "0000-0600" matches 559 but not 600. A range with equal
                ' ends, such as "0800-0800", never matches.
                If nowPeriod >= valBegin AndAlso nowPeriod < valEnd Then Return True
            End If
        Next

        Return False
    End Function

    Public Shared Function IsDayInExcludedList(excludeList As String, myDate As Date) As Boolean
        Dim excludedDays = TimeFuncs.DescribeDaysOfWeek(excludeList)
        ' The first three letters of the English day name are searched in the expanded list, e.g.
        ' "Sat,Mon" gives "Monday-Saturday", which a Saturday matches. An empty or unrecognised
        ' list gives "", so no day is excluded.
        Return Regex.Match(excludedDays, myDate.DayOfWeek.ToString().Substring(0, 3)).Success
    End Function

    Public Shared Function IsScheduledDay(curDate As Date, baseDate As Date, interval As Integer) As Boolean
        ' Whole days between the dates, modulo interval, e.g. base 10th, current 4th, interval 3:
        ' 6 Mod 3 = 0, so True. An interval of 0 throws DivideByZeroException.
        Return ((baseDate.Date - curDate.Date).Days Mod interval = 0)
    End Function

    Public Shared Function DescribeDaysOfWeek(excludeList As String, Optional intervalDays As Integer = 1, Optional selectedDayOfWeek As DayOfWeek = System.DayOfWeek.Sunday) As String
        'Supporter les groupes multiples.
        Dim result As String = String.Empty
        ' Matching is case-sensitive, so "mon" is not recognised. The output is always ordered
        ' Monday to Sunday, whatever the input order.
        If (Regex.Match(excludeList, "(Mon|Tue|Wed|Thu|Fri|Sat|Sun)+").Success = False) Then
            Return String.Empty
        End If

        If (Regex.Match(excludeList, "Mon+").Success) Then
            result &= System.DayOfWeek.Monday.ToString & "-"
        End If

        If (Regex.Match(excludeList, "Tue+").Success) Then
            result &= System.DayOfWeek.Tuesday.ToString & "-"
        End If

        If (Regex.Match(excludeList, "Wed+").Success) Then
            result &= System.DayOfWeek.Wednesday.ToString & "-"
        End If

        If (Regex.Match(excludeList, "Thu+").Success) Then
            result &= System.DayOfWeek.Thursday.ToString & "-"
        End If

        If (Regex.Match(excludeList, "Fri+").Success) Then
            result &= System.DayOfWeek.Friday.ToString & "-"
        End If

        If (Regex.Match(excludeList, "Sat+").Success) Then
            result &= System.DayOfWeek.Saturday.ToString & "-"
        End If

        If (Regex.Match(excludeList, "Sun+").Success) Then
            result &= System.DayOfWeek.Sunday.ToString & "-"
        End If

        ' Removes the trailing "-" left by the last day added.
        Dim l = result.Length
        If (l > 0) Then
            Return result.Substring(0, l - 1)
        Else
            Return result
        End If

    End Function

#End Region

    Public Shared Function ToFriendlyDisplay(timeSpan As TimeSpan, maxNrOfElements As Integer) As String

        Dim parts As IEnumerable(Of Tuple(Of TimeSpanElement, Integer)) = {
            Tuple.Create(TimeSpanElement.day, timeSpan.Days),
            Tuple.Create(TimeSpanElement.hour, timeSpan.Hours),
            Tuple.Create(TimeSpanElement.minute, timeSpan.Minutes),
            Tuple.Create(TimeSpanElement.second, timeSpan.Seconds)
        }

        ' Leading zero units are skipped, then at most maxNrOfElements are kept. Zeros after the
        ' first nonzero unit stay, e.g. 1 day 0 h 5 min with max 2 gives "1 day, 0 hour". A zero
        ' or negative span gives "".
        parts = parts.SkipWhile(Function(i) i.Item2 <= 0).Take(maxNrOfElements)

        ' The "s" is added only when the count is above 1, so 0 and 1 stay singular.
        Dim f As Func(Of Tuple(Of TimeFuncs.TimeSpanElement, Integer), String) = Function(x) String.Concat(CStr(x.Item2), " ", x.Item1.ToString(), If(x.Item2 > 1, "s", String.Empty))
        Return String.Join(", ", parts.Select(f))
    End Function

End Class
