' Offers MatchesAny overloads that test one value against a list, optionally after projecting both
' sides, and Case and Else builders whose results FPUtils.Select scans for the first match. The
' ParamArray overloads forward to the enumerable ones, which supply the default projection and
' equality.
Namespace Functional

Public Module MatchExtensions

    ''' <summary>
    ''' 檢查物件是否與給定集合中的任一項目相符
    ''' </summary>
    ''' <typeparam name="T">指定資料型別</typeparam>
    ''' <param name="equalityComparer">給定用於判斷相等性的條件判斷式，若無指定，則改為判斷相等符號</param>
    <System.Runtime.CompilerServices.Extension>
    Public Function MatchesAny(Of T)(obj As T, values As IEnumerable(Of T), Optional equalityComparer As Func(Of T, T, Boolean) = Nothing) As Boolean
        ' The default compares with obj.Equals, so obj must not be Nothing when values is
        ' non-empty.
        equalityComparer = If(equalityComparer, Function(x, y) x.Equals(y))
        Return values.Any(Function(x) equalityComparer(obj, x))
    End Function

    ''' <summary>
    ''' 檢查物件的投影結果，是否與給定集合中的任一項目相符
    ''' </summary>
    ''' <param name="valueSelector">指定物件的投影函數，若無指定，則改為直接使用物件本身的值</param>
    ''' <param name="equalityComparer">給定用於判斷相等性的條件判斷式，若無指定，則改為判斷相等符號</param>
    <System.Runtime.CompilerServices.Extension>
    Public Function MatchesAny(Of T, TResult)(obj As T, values As IEnumerable(Of T),
                                              Optional valueSelector As Func(Of T, TResult) = Nothing,
                                              Optional equalityComparer As Func(Of TResult, TResult, Boolean) = Nothing) As Boolean

        ' Without a selector each value is cast through Object to TResult, which fails at run time
        ' unless T converts to TResult.
        valueSelector = If(valueSelector, Function(x) CType(CObj(x), TResult))
        equalityComparer = If(equalityComparer, Function(x, y) x.Equals(y))

        ' Obj and every value are projected, then compared by the one-type overload: with ToUpper
        ' as selector, "ab" against {"AB", "cd"} gives True.
        Return MatchesAny(valueSelector(obj), values.Select(valueSelector), equalityComparer)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function MatchesAny(Of T)(obj As T, ParamArray values() As T) As Boolean
        ' AsEnumerable sends the call to the enumerable overload instead of back into this
        ' ParamArray one.
        Return MatchesAny(obj, values.AsEnumerable)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function MatchesAny(Of T, TResult)(obj As T, valueSelector As Func(Of T, TResult), ParamArray values() As T) As Boolean
        Return MatchesAny(obj, values.AsEnumerable, valueSelector)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function MatchesAny(Of T, TResult)(obj As T, valueSelector As Func(Of T, TResult), equalityComparer As Func(Of TResult, TResult, Boolean), ParamArray values() As T) As Boolean
        Return MatchesAny(obj, values.AsEnumerable, valueSelector, equalityComparer)
    End Function

    ''' <summary>
    ''' 判斷是否符合條件
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function [Case](Of TResult)(condition As Boolean, value As TResult) As FPUtils.MatchResult(Of TResult)
        ' The value is evaluated even when condition is False, since it is an ordinary argument.
        Return New FPUtils.MatchResult(Of TResult) With {
            .IsMatch = condition,
            .ProjectedValue = value
        }
    End Function

    ''' <summary>
    ''' 這個方法永遠會回傳值為 True 的結果，通常用於作為結果篩選中的最後一個運算式
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function [Else](Of TResult)(value As TResult) As FPUtils.MatchResult(Of TResult)
        ' Because Select stops at the first match, any entry placed after Else is never chosen.
        Return New FPUtils.MatchResult(Of TResult) With {
            .IsMatch = True,
            .IsDefault = True,
            .ProjectedValue = value
        }
    End Function

End Module
End Namespace
