' Extends LINQ with key-based Distinct built on the multi-key EqualityComparer, Head and Tail for
' splitting a sequence, Any and All that test one fixed item against many targets, and a Zip that
' yields key-value pairs.
Namespace Functional

Public Module LINQExtensions

    ''' <summary>
    ''' 經由鍵值函數進行同值項目篩選
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function Distinct(Of T, TKey)(col As IEnumerable(Of T), ParamArray keySelectors() As Func(Of T, TKey)) As IEnumerable(Of T)
        Dim comparer As New EqualityComparer(Of T, TKey)(keySelectors)
        ' Enumerable.Distinct keeps the first item of each group in source order; an item counts
        ' as a duplicate only when all selectors match.
        Return col.Distinct(comparer)
    End Function

    ''' <summary>
    ''' 經由鍵值函數進行同值項目篩選
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function Distinct(Of T, TKey)(col As IEnumerable(Of T), keySelector As Func(Of T, TKey)) As IEnumerable(Of T)
        Return col.Distinct(New EqualityComparer(Of T, TKey)(keySelector))
    End Function

    ''' <summary>
    ''' 傳回集合中的第一個項目
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function Head(Of T)(col As IEnumerable(Of T)) As T
        ' Indexing an IEnumerable binds to ElementAtOrDefault, so an empty sequence gives Nothing
        ' instead of throwing.
        Return col(0)
    End Function

    ''' <summary>
    ''' 傳回集合中，第一項以外的其他項目
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function Tail(Of T)(col As IEnumerable(Of T)) As IEnumerable(Of T)
        Return col.Skip(1)
    End Function

    ''' <summary>
    ''' 取出[目標集合中任一目標物件]，與指定物件相符的結果
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function Any(Of TItem, TTarget)(targets As IEnumerable(Of TTarget), item As TItem, condition As Func(Of TItem, TTarget, Boolean)) As Boolean
        Return targets.Any(Function(target) condition(item, target))
    End Function

    ''' <summary>
    ''' 取出[目標集合中任一目標]，與指定物件相符的結果
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function All(Of TItem, TTarget)(targets As IEnumerable(Of TTarget), item As TItem, condition As Func(Of TItem, TTarget, Boolean)) As Boolean
        ' The item is always the first argument of condition; an empty target list gives True here
        ' and False from Any.
        Return targets.All(Function(target) condition(item, target))
    End Function

    ''' <summary>
    ''' 將兩個集合合併為鍵值配對的形式，並回傳之
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ZipAsKeyValues(Of TKey, TValue)(seq1 As IEnumerable(Of TKey), seq2 As IEnumerable(Of TValue)) As IEnumerable(Of KeyValuePair(Of TKey, TValue))
        ' Pairs stop at the shorter sequence: three keys and two values give two pairs.
        Return seq1.Zip(seq2, Function(x, y) New KeyValuePair(Of TKey, TValue)(x, y))
    End Function

End Module
End Namespace
