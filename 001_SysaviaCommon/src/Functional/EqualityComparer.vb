' Treats two values of T as equal only when every key selector returns equal keys, checked in list
' order and stopping at the first mismatch.
Namespace Functional

Public Class EqualityComparer(Of T, TKey)
    Implements IEqualityComparer(Of T)

    Private keySelectors As List(Of Func(Of T, TKey))

    Public Sub New(keySelector As Func(Of T, TKey))
        Call Me.New({keySelector})
    End Sub

    ''' <param name="keySelectors">傳入的排序鍵值函數，排在越前面的優先比較</param>
    Public Sub New(keySelectors As IEnumerable(Of Func(Of T, TKey)))
        Me.keySelectors = keySelectors.ToList
    End Sub

    Public Overloads Function Equals(x As T, y As T) As Boolean Implements IEqualityComparer(Of T).Equals
        Return Me.keySelectors _
            .All(Function(ks)
                     Return ks(x).Equals(ks(y))
                 End Function)
    End Function

    Public Overloads Function GetHashCode(obj As T) As Integer Implements IEqualityComparer(Of T).GetHashCode
        ' Hashing by the first key alone keeps values that are equal under all keys in the same
        ' bucket; with no selectors, First throws.
        Return Me.keySelectors.First.Invoke(obj).GetHashCode
    End Function

End Class
End Namespace
