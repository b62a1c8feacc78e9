Imports System.Globalization
Imports Sysavia.Common
Imports Sysavia.Common.Logging
Imports Xunit

Namespace CommonTests

    ' Dates and times.
    Public Class DateTimeTests

        Private ReadOnly logger As New AdvancedLogger("CommonTests")

        <Fact>
        Public Sub Dates_CompareWithoutMilliseconds()
            Dim a As New Date(2020, 2, 13, 10, 15, 30, 999)
            Dim b As New Date(2020, 2, 13, 10, 15, 30, 1)
            Assert.True(DateFuncs.Equal(a, b))
            Assert.False(DateFuncs.After(a, b))
            ' b is 10:15:30 and a plus one second is 10:15:31, so b is before it once milliseconds
            ' are dropped.
            Assert.True(DateFuncs.Before(b, a.AddSeconds(1)))
            Assert.NotEqual(a, b)
        End Sub

        <Fact>
        Public Sub DateTimeInvariant_ParsedInGivenCultureOrFormat()
            Dim fr = CultureInfo.GetCultureInfo("fr-FR")
            ' In fr-FR the day comes first, so "13/02/2020" is 13 February.
            Assert.Equal(New Date(2020, 2, 13), DateTimeInvariant.FromString("13/02/2020", logger, ci:=fr).Value)
            ' The ISO form gives the same instant whatever culture is passed.
            Assert.Equal(New Date(2020, 2, 13, 10, 5, 0), DateTimeInvariant.FromString("2020-02-13T10:05:00", logger, ci:=fr).Value)
            Assert.Equal(New Date(2020, 2, 13), DateTimeInvariant.FromString("20200213", logger, "yyyyMMdd").Value)
            ' A trailing Z marks UTC, and the result comes back converted to local time.
            Assert.Equal(DateTimeKind.Local, DateTimeInvariant.FromString("2020-02-13T10:05:00Z", logger).Value.Kind)
            ' An empty string gives Nothing instead of an exception.
            Assert.Null(DateTimeInvariant.FromString("", logger))
            ' With an explicit format that the text does not match, the result is a
            ' FormatException, not Nothing.
            Assert.Throws(Of FormatException)(Function() DateTimeInvariant.FromString("13/02/2020", logger, "yyyyMMdd"))
        End Sub

        <Fact>
        Public Sub Schedule_TimeSpansAndExcludedDays()
            ' Spans are comma-separated HHmm-HHmm pairs. 21:05 falls in the 2000-2400 span.
            Assert.True(TimeFuncs.IsTimeInSpan("0000-0600,2000-2400", #9:05:00 PM#, Now))
            ' A span can wrap past midnight and its end is exclusive: 05:59 is inside 2000-0600
            ' and 06:00 is not.
            Assert.True(TimeFuncs.IsTimeInSpan("2000-0600", #5:59:00 AM#, Now))
            Assert.False(TimeFuncs.IsTimeInSpan("2000-0600", #6:00:00 AM#, Now))
            Assert.True(TimeFuncs.IsTimeInSpan("*", #6:00:00 AM#, Now))
            ' "bad" gives False, while "ab-cd" has the dash but no numbers and throws.
            Assert.False(TimeFuncs.IsTimeInSpan("bad", #6:00:00 AM#, Now))
            Assert.Throws(Of InvalidCastException)(Function() TimeFuncs.IsTimeInSpan("ab-cd", #6:00:00 AM#, Now))

            Assert.Equal("Monday-Saturday", TimeFuncs.DescribeDaysOfWeek("Sat,Mon"))
            Assert.True(TimeFuncs.IsDayInExcludedList("Sat,Mon", #2/15/2020#)) ' a Saturday
            Assert.False(TimeFuncs.IsDayInExcludedList("Sat,Mon", #2/16/2020#))
            ' Day matching is case-sensitive: "sat" does not match Saturday.
            Assert.False(TimeFuncs.IsDayInExcludedList("sat", #2/15/2020#))
            ' 4 to 10 February is 6 days, a multiple of 3, so the day is scheduled. 5 to 10
            ' February is 5 days, so it is not, and an interval of 0 throws on the division.
            Assert.True(TimeFuncs.IsScheduledDay(#2/4/2020#, #2/10/2020#, 3))
            Assert.False(TimeFuncs.IsScheduledDay(#2/5/2020#, #2/10/2020#, 3))
            Assert.Throws(Of DivideByZeroException)(Function() TimeFuncs.IsScheduledDay(#2/5/2020#, #2/10/2020#, 0))
        End Sub

        <Fact>
        Public Sub FriendlyDisplay_KeepsLeadingUnits()
            ' The TimeSpan is 1 day, 0 hours and 5 minutes. With two units the output keeps the
            ' zero hour and drops the minutes.
            Assert.Equal("1 day, 0 hour", TimeFuncs.ToFriendlyDisplay(New TimeSpan(1, 0, 5, 0), 2))
            Assert.Equal("2 hours, 30 minutes, 5 seconds", TimeFuncs.ToFriendlyDisplay(New TimeSpan(2, 30, 5), 3))
            ' A zero span gives an empty string.
            Assert.Equal("", TimeFuncs.ToFriendlyDisplay(TimeSpan.Zero, 2))
        End Sub
    End Class
End Namespace
