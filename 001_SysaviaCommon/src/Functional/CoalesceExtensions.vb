' Null-tolerant extension helpers. The IfNotNull overloads project a value only when the receiver
' exists and otherwise return a default. ToSafeString turns any value into text that is not
' Nothing. The sequence helpers treat a null collection as empty by calling AsSafeSequence first.
' IfEquals swaps a value that matches a given one for an alternate.
Imports System.Runtime.CompilerServices
Imports System.Collections

Namespace Functional
Public Module CoalesceExtensions

    ''' <summary>
    ''' coalesce==if( x != null)  {do something with x}
    ''' </summary>
    ''' <typeparam name="T">anytype</typeparam>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IfNotNull(Of T As Class)(obj As T, textSelector As Func(Of T, String), Optional defaultValue As String = "") As String
        ' The selector runs only for a non-null obj, so it needs no null check of its own. If the
        ' selector itself returns Nothing, that is returned as is and not replaced by
        ' defaultValue.
        Return If(obj Is Nothing, defaultValue, textSelector(obj))
    End Function

    ''' <summary>
    ''' coalesce==if( x != null)  {do something with x}
    ''' </summary>
    ''' <typeparam name="T">anytype</typeparam>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IfNotNull(Of T As Class, TValue As Class)(obj As T, valueSelector As Func(Of T, TValue), Optional defaultValue As TValue = Nothing) As TValue
        Return If(obj Is Nothing, defaultValue, valueSelector(obj))
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IfNotNull(Of T As Class)(obj As T, boolSelector As Func(Of T, Boolean), Optional defaultValue As Boolean = False) As Boolean
        Return If(obj Is Nothing, defaultValue, boolSelector(obj))
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IfNotNull(Of T As Class)(obj As T, intSelector As Func(Of T, Integer), Optional defaultValue As Integer = 0) As Integer
        Return If(obj Is Nothing, defaultValue, intSelector(obj))
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function IfNotNull(Of T As Structure, TValue As Class)(obj As T?, valueSelector As Func(Of T, TValue), Optional defaultValue As TValue = Nothing) As TValue
        ' Passing obj to a Func of T unwraps the nullable. The HasValue check keeps that unwrap
        ' from running on an empty value.
        Return If(Not obj.HasValue, defaultValue, valueSelector(obj))
    End Function


    ''' <summary>
    ''' coalesce==if( x != null)  {do something with x}
    ''' </summary>
    ''' <typeparam name="T">anytype</typeparam>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IfNotNull(Of T As Class, TValue)(obj As T, valueSelector As Func(Of T, IEnumerable(Of TValue))) As IEnumerable(Of TValue)
        ' Unlike the sequence helpers below, a null receiver gives Nothing here, not an empty
        ' sequence. Passing the result through AsSafeSequence makes it safe to enumerate.
        Return If(obj Is Nothing, Nothing, valueSelector(obj))
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function IfNotNull(Of T As Structure, TValue)(obj As T?, valueSelector As Func(Of T, IEnumerable(Of TValue))) As IEnumerable(Of TValue)
        Return If(Not obj.HasValue, Nothing, valueSelector(obj))
    End Function
	
 
    <System.Runtime.CompilerServices.Extension()>
    Public Function IfNotNullDo(Of T)(obj As T, action As Action(Of T)) As T
        ' For a non-nullable value-type T this test is always true, so action always runs. The
        ' receiver is returned so that calls can be chained.
        If Not obj Is Nothing Then
            action(obj)
        End If
        Return obj
    End Function

    ''' <summary>
    ''' if T is string, use String.IsNullOrEmpty() method
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToSafeString(Of T)(obj As T, nullString As String, Optional textSelector As Func(Of T, String) = Nothing) As String
        Dim safeText = nullString
        ' Strings are tested first so that both a null and an empty string map to nullString. A
        ' non-string such as 5 with nullString "n/a" gives "5".
        If TypeOf obj Is String Then
            safeText = TryCast(obj, String)
            safeText = If(String.IsNullOrEmpty(safeText), nullString, safeText)
        ElseIf Not obj Is Nothing Then
            'this is not a string
            Dim text = If(textSelector Is Nothing, obj.ToString(), textSelector(obj))
            ' A selector or ToString that returns Nothing also falls back to nullString. The
            ' result is therefore Nothing only if nullString is.
            safeText = If(text, nullString)
        End If
        Return safeText
    End Function

    ''' <summary>
    ''' if T is string, use String.IsNullOrEmpty() method
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function ToSafeString(Of T)(obj As T, Optional textSelector As Func(Of T, String) = Nothing) As String
        Return obj.ToSafeString("", textSelector)
    End Function


    <System.Runtime.CompilerServices.Extension()>
    Public Function ExcludeNulls(Of T As Class)(collection As IEnumerable(Of T)) As IEnumerable(Of T)
        ' A null collection becomes an empty list. The filter is a deferred query, so items are
        ' tested again each time the result is enumerated.
        Dim safeCollection = collection.AsSafeSequence()
        Return (From item In safeCollection Where Not item Is Nothing).AsSafeSequence()
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function ExcludeNullAndWhiteSpaces(collection As IEnumerable(Of String)) As IEnumerable(Of String)
        Dim safeCollection = collection.AsSafeSequence()
        Return (From item In safeCollection Where Not String.IsNullOrWhiteSpace(item)).AsSafeSequence()
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ExcludeNulls(Of T As Class, TKey As Class)(collection As IEnumerable(Of T), keySelector As Func(Of T, TKey)) As IEnumerable(Of T)
        Dim safeCollection = collection.AsSafeSequence()
        ' Keeps items whose selected key is not Nothing. The items themselves are not checked for
        ' Nothing before keySelector runs on them.
        Return (From item In safeCollection.Where(Function(x) Not keySelector(x) Is Nothing)).AsSafeSequence()
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function SafeCount(Of T)(items As IEnumerable(Of T), Optional predicate As Func(Of T, Boolean) = Nothing) As Integer
        If items Is Nothing Then
            Return 0
        Else
            Dim safeCollection = items.AsSafeSequence()
            If predicate Is Nothing Then
                ' Count enumerates the whole sequence unless it is an ICollection, which answers
                ' from its stored count.
                Return safeCollection.Count
            Else
                Return safeCollection.Where(predicate).Count
            End If
        End If
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function SafeCount(items As IEnumerable) As Integer
        If items Is Nothing Then
            Return 0
        Else
            ' The non-generic count walks the enumerator to its end, so each call costs a full
            ' pass over items.
            Dim etr As IEnumerator = items.GetEnumerator()
            Dim count As Integer = 0
            While etr.MoveNext
                count = count + 1
            End While
            Return count
        End If
        
    End Function
    ''' <summary>
    ''' can be used as a ternary operator
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IfEquals(Of T)(value As T, condition As T, alternateValue As T) As T
        ' Uses the default equality comparer: 0.IfEquals(0, 10) gives 10, and 5.IfEquals(0, 10)
        ' gives 5.
        Return If(EqualityComparer(Of T).Default.Equals(value, condition), alternateValue, value)
    End Function

    ''' <summary>
    ''' can be used as a ternary operator
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function IfEquals(Of T, TKey)(value As T, condition As T, alternateValue As T, comparisonKeySelector As Func(Of T, TKey)) As T
        ' Only the selected keys are compared. With a selector of s.ToUpper(), value "abc",
        ' condition "ABC" and alternate "x", both keys are "ABC", so the result is "x". The
        ' selector runs on both value and condition, so it must accept each of them.
        Return If(EqualityComparer(Of TKey).Default.Equals(comparisonKeySelector(value), comparisonKeySelector(condition)), alternateValue, value)
    End Function
	
    <System.Runtime.CompilerServices.Extension()>
    Public Function AsSafeSequence(Of T)(seq As IEnumerable(Of T)) As IEnumerable(Of T)
        ' A null input gets a new empty List, so callers can enumerate the result without checking
        ' for null.
        Return If(seq Is Nothing, New List(Of T)(), seq)
    End Function

End Module
End Namespace
