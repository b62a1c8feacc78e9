Namespace Data
''' <summary>One property change recorded by PropertyChangeTracker.</summary>
Public Class ChangedField
    Public ReadOnly Property FieldName As String
    Public ReadOnly Property OldValue As Object
    Public ReadOnly Property NewValue As Object

    Public Sub New(fieldName As String, oldValue As Object, newValue As Object)
        Me.FieldName = fieldName
        Me.OldValue = oldValue
        Me.NewValue = newValue
    End Sub
End Class
End Namespace

Namespace Data
''' <summary>
''' PropertyChanged arguments that also carry the value before and after the change, for
''' PropertyChangeTracker.
''' </summary>
Public Class PropertyValueChangedEventArgs
    Inherits System.ComponentModel.PropertyChangedEventArgs
    Public ReadOnly Property OldValue As Object
    Public ReadOnly Property CurrentValue As Object

    Public Sub New(propertyName As String, oldValue As Object, currentValue As Object)
        MyBase.New(propertyName)
        Me.OldValue = oldValue
        Me.CurrentValue = currentValue
    End Sub
End Class

Public Module PropertyChangedEventArgsExtension
    ''' <summary>The value before the change; Nothing when the arguments do not carry it.</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetOldValue(arg As System.ComponentModel.PropertyChangedEventArgs) As Object
        Dim valueArgs = TryCast(arg, PropertyValueChangedEventArgs)
        Return If(valueArgs Is Nothing, Nothing, valueArgs.OldValue)
    End Function

    ''' <summary>The value after the change; Nothing when the arguments do not carry it.</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function GetCurrentValue(arg As System.ComponentModel.PropertyChangedEventArgs) As Object
        Dim valueArgs = TryCast(arg, PropertyValueChangedEventArgs)
        Return If(valueArgs Is Nothing, Nothing, valueArgs.CurrentValue)
    End Function
End Module
End Namespace
