' Holds null checks over collections and a first-match selector that walks MatchResult entries
' built by Case and Else.
Namespace Functional

Public Class FPUtils

    ''' <summary>
    ''' 判斷某一集合中是否含有空值
    ''' </summary>
    Public Shared Function AnyNull(Of T As Class)(items As IEnumerable(Of T)) As Boolean
        ' A Nothing collection counts as containing null; an empty one gives False.
        Return If(items Is Nothing, True, items.Any(Function(x) x Is Nothing))
    End Function

    ''' <summary>
    ''' 判斷某一集合中是否全都為空值
    ''' </summary>
    Public Shared Function AllNull(Of T As Class)(items As IEnumerable(Of T)) As Boolean
        ' Both a Nothing collection and an empty one give True.
        Return If(items Is Nothing, True, items.All(Function(x) x Is Nothing))
    End Function

    ''' <summary>
    ''' 找出第一個滿足條件的運算式，並回傳投影結果
    ''' </summary>
    Public Shared Function [Select](Of TResult)(ParamArray matchResults As MatchResult(Of TResult)()) As TResult
        Dim matched = matchResults.FirstOrDefault(Function(x) x.IsMatch)
        ' Entries are checked in argument order; if none matches, the result is Nothing, the
        ' default of TResult.
        Return If(matched Is Nothing, Nothing, matched.ProjectedValue)
    End Function

    Public Class MatchResult(Of TResult)
        Public Property IsMatch As Boolean
        Public Property IsDefault As Boolean
        Public Property ProjectedValue As TResult
    End Class
End Class
End Namespace
