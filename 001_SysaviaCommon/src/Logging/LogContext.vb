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
        Me.logger = logger
        isSilent = options.HasFlag(LogContextOptions.Silent)
        isDebugOnly = options.HasFlag(LogContextOptions.DebugOnly)
        newCallStackFrame = options.HasFlag(LogContextOptions.NewCallStackFrame)
        threaded = options.HasFlag(LogContextOptions.Threaded)
        Me.threadName = threadName
        ' The call text is built before the Silent check, so LogException, the result heading and
        ' SavedMethodCallTextProperty have it even when the context is silent.
        savedMethodCallText = logger.GetMethodCallText(methodStr, objectStr, stateStr, arguments)
        ' A silent context enters neither thread nor method, and Dispose returns before leaving
        ' either one, so the logger's enter and leave calls stay paired.
        If isSilent Then Return
        ' The thread is entered before the method frame, and Dispose leaves them in the reverse
        ' order.
        If threaded Then logger.EnterThread(threadName)
        If newCallStackFrame Then logger.EnterMethod(savedMethodCallText)
    End Sub
    Public Sub SetFaulted()
        hasFaulted = True
    End Sub
    Public Sub SetCanceled()
        hasCanceled = True
    End Sub
    Public ReadOnly Property SILogger As AdvancedLogger
        Get
            Return logger
        End Get
    End Property
    Public ReadOnly Property SavedMethodCallTextProperty As String
        Get
            Return savedMethodCallText
        End Get
    End Property
    ''' <summary>
    ''' Protected but not Overridable, so derived classes can call it but cannot override it.
    ''' </summary>
    Protected Sub Dispose(disposing As Boolean)
        ' Closes the logged section once: the result data, then leaving the method (with the
        ' result text, or failed/canceled) and the thread.
        If disposedValue Then Return
        ' The flag is set before anything else runs, so a second Dispose call does nothing, even
        ' if the first one threw inside a logger call.
        disposedValue = True
        If Not disposing Then Return
        ' UpdateResult still runs when silent, because it comes before the isSilent check.
        If mayBeUpdated Then UpdateResult()
        If isSilent Then Return
        If Not String.IsNullOrEmpty(resultData) Then logger.LogData(resultData, "Result of " & savedMethodCallText)
        ' Faulted takes precedence over canceled. For example, faulted with resultText "42" gives
        ' "failed, returned 42", only "42" gives "returned 42", and neither gives an empty string.
        Dim outcome = If(hasFaulted, "failed", If(hasCanceled, "canceled", ""))
        If Not String.IsNullOrEmpty(resultText) Then outcome = If(outcome = "", "", outcome & ", ") & "returned " & resultText
        ' The outcome reaches the logger only through leaving the method frame; without
        ' NewCallStackFrame, only resultData is logged.
        If newCallStackFrame Then logger.leaveMethodInternal(outcome)
        If threaded Then logger.LeaveThread(threadName)
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
    Public Sub LogString(text As String)
        If isSilent Then Return
        ' With DebugOnly, text is sent to logger.Debug instead of LogString; every formatted and
        ' conditional variant goes through here.
        If isDebugOnly Then logger.Debug(text) Else logger.LogString(text)
    End Sub
    Public Sub LogFormattedString(text As String, ParamArray objects As Object())
        ' Formatting happens before the silent check, so a bad format string throws even in a
        ' silent context.
        LogString(String.Format(text, objects))
    End Sub
    Public Sub LogConditional(condition As Boolean, message As String)
        If condition Then LogString(message)
    End Sub
    Public Sub LogConditional(condition As Func(Of Boolean), message As String)
        ' The delegate is called even when the context is silent, so any side effects it has still
        ' happen.
        If condition() Then LogString(message)
    End Sub
    Public Sub LogValue(Of T)(value As T, name As String)
        If Not isSilent Then logger.LogValue(value, name)
    End Sub
    Public Sub LogValues(Of T)(ParamArray values As Tuple(Of T, String)())
        If Not isSilent Then logger.LogValues(values)
    End Sub
    Public Sub LogError(format As String, ParamArray objects As Object())
        ' Errors, warnings and fatals ignore both Silent and DebugOnly and are always forwarded to
        ' the logger.
        logger.LogFormattedError(format, objects)
    End Sub
    Public Sub LogWarning(format As String, ParamArray objects As Object())
        logger.LogFormattedWarning(format, objects)
    End Sub
    Public Sub LogFatal(format As String, ParamArray objects As Object())
        logger.LogFormattedFatal(format, objects)
    End Sub
    Public Sub LogData(data As String, message As String)
        If Not isSilent Then logger.LogData(data, message)
    End Sub
    Public Sub LogOutput(Of T)(data As IEnumerable(Of T), description As String, Optional dumper As Func(Of IEnumerable(Of T), String) = Nothing)
        If Not isSilent Then logger.LogOutput(data, description, dumper)
    End Sub
    Public Sub LogException(ex As Exception)
        ' Exceptions are logged regardless of Silent and are tagged with the saved call text of
        ' this context.
        logger.LogException(ex, savedMethodCallText)
    End Sub
    Public Sub Watch(Of T)(name As String, value As T)
        If Not isSilent Then logger.Watch(name, value)
    End Sub
End Class

End Namespace
