' Pairs a value with the text a list control shows for it, then recovers the value. ComboItem(Of
' T) returns that text from ToString. The non-generic ComboItem builds items with T inferred and
' unwraps an Object back to T, throwing ArgumentException for any other wrapper type.
Imports System.Runtime.CompilerServices
Imports Sysavia.Common.Logging

Namespace UI

Public Class ComboItem(Of T)
    Private Property _bindingObject As T
    Private Property _displayValue As String

    ''' <summary>
    ''' Initialized to True and never changed in the shown code, so ExtractObject always returns the
    ''' stored value.
    ''' </summary>
    Public ReadOnly Property HasBindingObject As Boolean = True

    Public ReadOnly Property BindingObject As T
        Get
            Return _bindingObject
        End Get
    End Property

    Public ReadOnly Property Display As String
        Get
            Return _displayValue
        End Get
    End Property

    Public Sub New(ByVal aBindingValue As T, ByVal aDisplayValue As String)
        _bindingObject = aBindingValue
        _displayValue = aDisplayValue
    End Sub

    Public Sub New(ByVal aBindingValue As T)
        _bindingObject = aBindingValue
        ' A reference-type T passed as Nothing throws here when ToString is called.
        _displayValue = aBindingValue.ToString
    End Sub

    Public Overrides Function ToString() As String
        Return _displayValue
    End Function

End Class

Public Class ComboItem

    Public Shared Function Create(Of T)(ByVal item As T, ByVal displayString As String) As ComboItem(Of T)
        Return New ComboItem(Of T)(item, displayString)
    End Function

    Public Shared Function ExtractObject(Of T)(tag As Object, Optional logger As AdvancedLogger = Nothing) As T

        ' The wrapper type must match exactly, so a ComboItem(Of String) tag fails for
        ' ExtractObject(Of Object).
        If Not TypeOf tag Is ComboItem(Of T) Then

            Dim argEx As New ArgumentException(
                    $"tag object sent as parameter where conversion to ComboItem(of {GetType(T).FullName}) was expected." & vbCr &
                    " tag object was an instance of " & tag.GetType.FullName &
                    " tag object can can be converted to (of " & GetType(T).FullName &
                    ") or to (of System.Object) but could not be converted to (of " & GetType(T).FullName & ")")
            ' With a logger, the exception that LogException returns is the one thrown.
            Throw If(logger Is Nothing, argEx, logger.LogException(argEx))

        End If

        Dim cItem As ComboItem(Of T) = CType(tag, ComboItem(Of T))
        If cItem.HasBindingObject Then Return cItem.BindingObject

    End Function

End Class
End Namespace
