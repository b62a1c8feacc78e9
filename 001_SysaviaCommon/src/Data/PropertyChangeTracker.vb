' Records property changes of an INotifyPropertyChanged object. TrackChanges subscribes a handler,
' each PropertyChanged event compares the old and current values taken from the event args and
' appends a ChangedField when they differ, and Dispose unsubscribes.
Imports System.ComponentModel
Imports System.Linq.Expressions
Imports System.Reflection
Imports System.Runtime.CompilerServices

Namespace Data
Public Module INotifyPropertyChanged_Extension
    <Extension>
    Public Function TrackChanges(target As INotifyPropertyChanged, logger As Common.Logging.AdvancedLogger) As PropertyChangeTracker

        Return PropertyChangeTracker.TrackChanges(target, logger)

    End Function
End Module
Public Class PropertyChangeTracker
    Implements IDisposable
    Private Sub New(target As INotifyPropertyChanged, logger As Logging.AdvancedLogger)

        _changes = New List(Of ChangedField)
        _target = target
        _logger = logger
        ' Kept in a field so Dispose can remove this same delegate; RemoveHandler with a new
        ' lambda would not match, and the target would keep the tracker alive.
        _dataChangedEventHandler = Sub(obj, arg) OnPropertyChanged(arg)
        AddHandler _target.PropertyChanged, _dataChangedEventHandler

    End Sub
    Public Shared Function TrackChanges(target As INotifyPropertyChanged, logger As Common.Logging.AdvancedLogger) As PropertyChangeTracker
        Return New PropertyChangeTracker(target, logger)
    End Function
    Private Sub OnPropertyChanged(arg As PropertyChangedEventArgs)

        Dim old As Object = arg.GetOldValue
        Dim current As Object = arg.GetCurrentValue
        If old Is Nothing AndAlso current Is Nothing Then
            ' don't log
        ElseIf old IsNot Nothing AndAlso current Is Nothing OrElse old Is Nothing AndAlso current IsNot Nothing OrElse old.Equals(current) = False Then
            _changes.Add(New ChangedField(arg.PropertyName, old, current))
        Else
            ' don't log
        End If

    End Sub

#Region "Properties"
    Private _changes As List(Of ChangedField)
    Private _target As INotifyPropertyChanged
    Private _dataChangedEventHandler As PropertyChangedEventHandler
    Private _logger As Logging.AdvancedLogger
    Public ReadOnly Property Changes As IEnumerable(Of ChangedField)
        Get
            ' A read-only wrapper over the live list, so entries added later, and those recorded
            ' before Dispose, stay visible.
            Return _changes.AsReadOnly
        End Get
    End Property
#End Region
#Region "IDisposable"
    Public Sub Dispose() Implements IDisposable.Dispose
        If _target IsNot Nothing AndAlso _dataChangedEventHandler IsNot Nothing Then RemoveHandler _target.PropertyChanged, _dataChangedEventHandler
    End Sub
#End Region
End Class


End Namespace
