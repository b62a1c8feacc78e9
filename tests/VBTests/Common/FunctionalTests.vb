Imports Sysavia.Common.Functional
Imports Xunit

Namespace CommonTests

    ' Coalesce, matching and LINQ helpers.
    Public Class FunctionalTests

        <Fact>
        Public Sub Coalesce_NothingTakesTheDefault()
            ' The receiver is Nothing, and IfNotNull is expected to return the fallback "none"
            ' without calling the projection; a non-null "ab" is projected to "AB".
            Dim none As String = Nothing
            Assert.Equal("none", none.IfNotNull(Function(x) x.ToUpper(), "none"))
            Assert.Equal("AB", "ab".IfNotNull(Function(x) x.ToUpper(), "none"))
            ' ToSafeString treats the empty string like a missing value and returns the fallback
            ' "null"; the number 5 is turned into its text "5".
            Assert.Equal("null", "".ToSafeString("null"))
            Assert.Equal("5", 5.ToSafeString("null"))
            Assert.Equal({"a", "b"}, {"a", Nothing, "b"}.ExcludeNulls())
            ' ExcludeNullAndWhiteSpaces drops the blank " " as well as Nothing, and the order of
            ' what is left stays the same.
            Assert.Equal({"a"}, {" ", "a", Nothing}.ExcludeNullAndWhiteSpaces())
            ' SafeCount on a Nothing sequence is expected to give 0.
            Assert.Equal(0, CType(Nothing, IEnumerable(Of String)).SafeCount())
            ' IfEquals swaps in the replacement only when the receiver equals the test value: 0
            ' becomes 5, while 3 stays 3.
            Assert.Equal(5, 0.IfEquals(0, 5))
            Assert.Equal(3, 3.IfEquals(0, 5))
        End Sub

        <Fact>
        Public Sub Match_FirstCaseWinsElseLast()
            Assert.True(3.MatchesAny(1, 2, 3))
            ' A plain MatchesAny uses ordinary equality, so "A" misses "a"; the overload with a
            ' projection lowers "A" to "a" first and so matches.
            Assert.False("A".MatchesAny("a", "b"))
            Assert.True("A".MatchesAny(Function(s) s.ToLower(), "a", "b"))
            ' Select returns the value of the first Case whose condition is True: 1 > 2 fails, 2 >
            ' 1 picks "two". The Else value is used only when no case holds, as the next line
            ' shows.
            Assert.Equal("two", FPUtils.Select((1 > 2).Case("one"), (2 > 1).Case("two"), "else".Else()))
            Assert.Equal("else", FPUtils.Select((1 > 2).Case("one"), "else".Else()))
            ' AnyNull holds if one element is Nothing; AllNull needs every element to be Nothing.
            Assert.True(FPUtils.AnyNull({"a", Nothing}))
            Assert.False(FPUtils.AllNull({"a", Nothing}))
        End Sub

        <Fact>
        Public Sub Linq_DistinctByKeysHeadTailZip()
            Dim words = {"apple", "avocado", "banana", "blueberry", "cherry"}
            ' Distinct with a key selector keeps the first word for each key: the first letters a,
            ' b and c give apple, banana and cherry.
            Assert.Equal({"apple", "banana", "cherry"}, words.Distinct(Function(w) w(0)))
            ' With two key selectors, all five words stay, because no two of them share both a
            ' first letter and a length (apple 5, avocado 7, banana 6, blueberry 9, cherry 6).
            Assert.Equal({"apple", "avocado", "banana", "blueberry", "cherry"}, words.Distinct(Function(w As String) w(0).ToString(), Function(w As String) w.Length.ToString()))
            Assert.Equal("apple", words.Head())
            ' Head of an empty array gives Nothing instead of an exception.
            Assert.Null(New String() {}.Head())
            ' Tail drops only the first element, so 4 of the 5 remain.
            Assert.Equal(4, words.Tail().Count())
            ' ZipAsKeyValues stops at the shorter sequence. "c" gets no pair, so there are two
            ' pairs, and pairs(1) is "b" with 2.
            Dim pairs = {"a", "b", "c"}.ZipAsKeyValues({1, 2}).ToList()
            Assert.Equal(2, pairs.Count)
            Assert.Equal(2, pairs(1).Value)
            ' The extra argument 4 is passed to the predicate along with each element. The
            ' comparison holds for exactly one of the two elements, so Any is true and All is
            ' false.
            Assert.True({1, 5}.Any(4, Function(i, t) t > i))
            Assert.False({1, 5}.All(4, Function(i, t) t > i))
            ' Cast returns a value of the target type, AsType gives Nothing for a value of another
            ' type, and Cast to Date on a non-date string throws InvalidCastException.
            Assert.Equal("x", CastExtensions.Cast(Of String)("x"))
            Assert.Null(CastExtensions.AsType(Of String)(1))
            Assert.Throws(Of InvalidCastException)(Function() CastExtensions.Cast(Of Date)("x"))
        End Sub
    End Class
End Namespace
