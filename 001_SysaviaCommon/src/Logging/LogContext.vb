Namespace Logging
''' <summary>
''' The ILoggerHost extensions return this type. Used in a Using block, Dispose runs even when the
''' wrapped code throws.
''' </summary>
Public Class LogContext
    Implements IDisposable

    Protected resultText As String
    Protected resultData As String
    Private isSilent As Boolean
    Private isDebugOnly As Boolean
    Private newCallStackFrame As Boolean
    Private threaded As Boolean
    Private threadName As String
    Private savedMethodCallText As String
    Private hasFaulted As Boolean
    Private hasCanceled As Boolean
    Protected logger As AdvancedLogger
    Private disposedValue As Boolean
    ''' <summary>
    ''' Set by LogContext(Of T).LogResult: Dispose then asks UpdateResult for resultText and resultData.
    ''' </summary>
    Protected mayBeUpdated As Boolean
    Protected Overridable Sub UpdateResult()
    End Sub

    ''' <summary>
    ''' threadName and every string after it are positional; the remaining strings go into
    ''' arguments.
    ''' </summary>
    Public Sub New(logger As AdvancedLogger, options As LogContextOptions,
                   methodStr As String, objectStr As String, stateStr As String, threadName As String, ParamArray arguments As String())
    End Sub
    Public Sub SetFaulted()
    End Sub
    Public Sub SetCanceled()
    End Sub
    Public ReadOnly Property SILogger As AdvancedLogger
        Get
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property SavedMethodCallTextProperty As String
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Protected but not Overridable, so derived classes can call it but cannot override it.
    ''' </summary>
    Protected Sub Dispose(disposing As Boolean)
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
    Public Sub LogString(text As String)
    End Sub
    Public Sub LogFormattedString(text As String, ParamArray objects As Object())
    End Sub
    Public Sub LogConditional(condition As Boolean, message As String)
    End Sub
    Public Sub LogConditional(condition As Func(Of Boolean), message As String)
    End Sub
    Public Sub LogValue(Of T)(value As T, name As String)
    End Sub
    Public Sub LogValues(Of T)(ParamArray values As Tuple(Of T, String)())
    End Sub
    Public Sub LogError(format As String, ParamArray objects As Object())
    End Sub
    Public Sub LogWarning(format As String, ParamArray objects As Object())
    End Sub
    Public Sub LogFatal(format As String, ParamArray objects As Object())
    End Sub
    Public Sub LogData(data As String, message As String)
    End Sub
    Public Sub LogOutput(Of T)(data As IEnumerable(Of T), description As String, Optional dumper As Func(Of IEnumerable(Of T), String) = Nothing)
    End Sub
    Public Sub LogException(ex As Exception)
    End Sub
    Public Sub Watch(Of T)(name As String, value As T)
    End Sub
End Class

End Namespace
