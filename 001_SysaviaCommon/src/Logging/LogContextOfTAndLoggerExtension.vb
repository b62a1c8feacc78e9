Imports System.Threading.Tasks
Imports System.Runtime.CompilerServices
Imports Sysavia.Common.CiscoSpecific
Imports Sysavia.Common.CiscoSpecific.AXL

Namespace Logging

    ''' <summary>
    ''' Typed context. Each LogResult overload stores the result and its formatter, sets
    ''' mayBeUpdated and then disposes this context, so LogResult ends the logged section and should
    ''' be the last call on the instance. Result keeps the value afterwards.
    ''' </summary>
    Public Class LogContext(Of T)
        Inherits LogContext


        ''' <summary>
        ''' Use <see cref="LogMethod"/> and <see cref="LogResult"/> to assign final class instance
        ''' </summary>
        Private _result As T

        Private _resultDescriber As Func(Of T, String)
        Private _resultDumper As Func(Of T, String)

        Public Sub New(logger As AdvancedLogger, options As LogContextOptions,
                       methodStr As String, objectStr As String, stateStr As String, threadName As String, ParamArray arguments As String())
            MyBase.New(logger, options, methodStr, objectStr, stateStr, threadName, arguments)
        End Sub

        ''' <summary>
        ''' Called by Dispose once a LogResult overload has set mayBeUpdated.
        ''' </summary>
        Protected Overrides Sub UpdateResult()
            updateResultData()
            updateResultText()
        End Sub


        ''' <summary>
        ''' Holds the default of T until a LogResult overload has run.
        ''' </summary>
        Public ReadOnly Property Result As T
            Get
                Return _result
            End Get
        End Property

        ''' <summary>
        ''' If <see cref="resultDumper"/> is provided it will be used to dump <paramref name="resultValue"/>
        ''' </summary>
        Public Function LogResult(resultValue As T,
                                  Optional resultDumper As Func(Of T, String) = Nothing,
                                  Optional resultDescriber As Func(Of T, String) = Nothing) As T
            _result = resultValue
            _resultDumper = resultDumper
            _resultDescriber = resultDescriber 'do not use now

            ' The result and formatters are assigned before mayBeUpdated and Dispose, so they are
            ' already in place when the context is closed.
            mayBeUpdated = True
            Dispose()

            ' Returns the argument unchanged so a method can end with Return ctx.LogResult(value).
            Return resultValue
        End Function

        ''' <summary>
        ''' Results dumping and describing is unified and handled by LogContext class: use dumper
        ''' </summary>
        Public Function LogResult(Of TItem)(resultValue As IEnumerable(Of TItem), resultDumper As Func(Of TItem, String), itemName As String) As IEnumerable(Of TItem)
            _result = resultValue
            ' The dumper is typed Func(Of T, String), so the stored result is cast back to
            ' IEnumerable(Of TItem); this holds because _result was just assigned from
            ' resultValue. Example: 3 items with itemName "user" give "3 user(s):", a newline and
            ' the dumped items, while 0 items give "0 user(s)" with no list. Count and Dump each
            ' enumerate the sequence, so a deferred query runs up to three times when the context
            ' is disposed.
            _resultDumper = Function(x)
                                Dim items = DirectCast(CObj(x), IEnumerable(Of TItem))
                                Return items.Count & " " & itemName & "(s)" & If(items.Count = 0, "", ":" & Environment.NewLine & LogHelpers.Dump(items, resultDumper))
                            End Function
            _resultDescriber = Nothing

            mayBeUpdated = True
            Dispose()

            Return resultValue
        End Function
        Public Function LogResult(Of TItem)(resultValue As IEnumerable(Of TItem), resultDescriber As Func(Of TItem, String)) As IEnumerable(Of TItem)
            _result = resultValue
            ' Only the count is logged, e.g. "5 item(s)".
            _resultDumper = Function(x) DirectCast(CObj(x), IEnumerable(Of TItem)).Count & " item(s)"
            _resultDescriber = Nothing

            mayBeUpdated = True
            Dispose()

            Return resultValue
        End Function

        ''' <summary>
        ''' Both update helpers do nothing when no formatter was set or the result is Nothing, so
        ''' _resultData and _resultText keep their previous values.
        ''' </summary>
        Private Sub updateResultData()
            If Not _resultDumper Is Nothing AndAlso Not _result Is Nothing Then resultData = _resultDumper(_result)
        End Sub
        Private Sub updateResultText()
            If Not _resultDescriber Is Nothing AndAlso Not _result Is Nothing Then resultText = _resultDescriber(_result)
        End Sub

        Public Sub LogResult(ByVal results As IEnumerable(Of SQLResultRow), dumper As Object, itemName As String)
            ' dumper may be a row dumper; by default a row shows as "field=value, ...". itemName names a row.
            Dim rowDumper = If(TryCast(dumper, Func(Of SQLResultRow, String)),
                               Function(row As SQLResultRow) String.Join(", ", row.KeyValues.Select(Function(kv) kv.Key & "=" & kv.Value)))
            LogResult(results, rowDumper, If(itemName, "row"))
        End Sub
    End Class

    ''' <summary>
    ''' Every overload forwards to logger.logCore. They differ only in verbosity (method or
    ''' methodCompact), object and state strings, arguments, thread name and ignoreLoggingOptions.
    ''' </summary>
    Public Module LoggerExtension

#Region " Methods "
        <Extension>
        Public Function LogMethod(logger As AdvancedLogger, ByVal methodStr As String) As LogContext
            Return logger.logCore(LogVerbosity.method, methodStr)
        End Function

        ''' <summary>
        ''' Return log context that doesn't call any AdvancedLogger functions when running in Release mode
        ''' </summary>
        <Extension>
        Public Function LogMethodDebugOnly(logger As AdvancedLogger, ByVal methodStr As String) As LogContext
#If Not Debug Then
            ' In Release builds this returns Nothing, so callers must allow for a Nothing context.
            ' A Using block skips Dispose on Nothing, but calling a member such as LogResult
            ' directly would throw.
            Return Nothing
#End If
            Return logger.logCore(LogVerbosity.method, methodStr)
        End Function

        ''' <summary>
        ''' Creates logging context that doesn't produces any log output but 
        ''' saves BeginTimestamp (and then calculates AmountCalcTime including Logging and Tracking time)
        ''' </summary>
        ''' <remarks>
        ''' LogContext must be disposed or its final time will not be counted
        ''' </remarks>
        <Extension()>
        Public Function LogMethodSilent(logger As AdvancedLogger, ByVal methodStr As String) As LogContext
            Return logger.logCore(LogVerbosity.method, methodStr, True)
        End Function

        <Extension>
        Public Function LogMethodAsync(logger As AdvancedLogger, ByVal methodStr As String) As LogContext
            ' Task.CurrentId is used as the thread name. It is Nothing when this is called outside
            ' a running task.
            Return logger.logCore(LogVerbosity.method, methodStr, threadName:=Task.CurrentId?.ToString)
        End Function


        ''' <summary>
        ''' Perform logger.LogCodeSection(message1) on first call, 
        ''' then will measure execution time of code bounded with two call of this method
        ''' </summary>
        <Extension()>
        Public Function MeasureExecTime(logger As AdvancedLogger, ByVal message1 As String, Optional message2 As String = "") As LogContext
            Return logger.logCore(LogVerbosity.method, message1, ignoreLoggingOptions:=True)
        End Function

        ''' <summary>
        ''' Allows to track single line code section execution time
        ''' </summary>
        <Extension()>
        Public Function LogCodeSection(logger As AdvancedLogger, ByVal message As String) As LogContext
            Return logger.logCore(LogVerbosity.method, message)
        End Function

        <Extension()>
        Public Function LogCodeSection(logger As AdvancedLogger, ByVal message As String, ParamArray arguments() As String) As LogContext
            Return logger.logCore(LogVerbosity.method, message, arguments:=arguments)
        End Function

        <Extension>
        Public Function LogMethod(logger As AdvancedLogger, ByVal methodStr As String, ParamArray arguments As String()) As LogContext
            Return logger.logCore(LogVerbosity.method, methodStr, arguments:=arguments)
        End Function

        <Extension>
        Public Function LogMethodAsync(logger As AdvancedLogger, ByVal methodStr As String, ByVal threadName As String, ParamArray arguments As String()) As LogContext
            Return logger.logCore(LogVerbosity.method, methodStr, threadName:=threadName, arguments:=arguments)
        End Function

        <Extension>
        Public Function LogMethodAsyncDebugOnly(logger As AdvancedLogger, ByVal methodStr As String, ByVal threadName As String, ParamArray arguments As String()) As LogContext
#If Not DEBUG Then
            Return Nothing
#End If
            Return logger.logCore(LogVerbosity.method, methodStr, threadName:=threadName, arguments:=arguments)
        End Function

        ''' <summary>
        ''' Uses parameters list
        ''' </summary>
        ''' <remarks>Intended to use with LogFull() returning LogContext where LogContext.AddState() method can be used</remarks>
        <Extension>
        Public Function LogMethodFull(logger As AdvancedLogger, ByVal methodStr As String, ByVal objectStr As String, ByVal stateStr As String, ParamArray arguments As String()) As LogContext
            Return logger.logCore(LogVerbosity.method, methodStr, objectStr, stateStr, arguments:=arguments)
        End Function
        ''' <summary>
        ''' Not shows input params
        ''' </summary>
        ''' <remarks>Intended to use with LogFull() returning LogContext where LogContext.AddState() method can be used</remarks>
        <Extension>
        Public Function LogMethodFullCompact(logger As AdvancedLogger, ByVal methodStr As String, ByVal objectStr As String, ByVal stateStr As String, ParamArray arguments As String()) As LogContext
            Return logger.logCore(LogVerbosity.methodCompact, methodStr, objectStr, stateStr, arguments:=arguments)
        End Function

        <Extension()>
        Public Function LogMethod(Of T)(logger As AdvancedLogger, ByVal methodStr As String) As LogContext(Of T)
            Return logger.logCore(Of T)(LogVerbosity.method, methodStr)
        End Function

        ''' <summary>
        ''' Will call LogMethod and return LogContext(of T) that doesn't call any AdvancedLogger functions when running in Release mode
        ''' </summary>
        <Extension()>
        Public Function LogMethodDebugOnly(Of T)(logger As AdvancedLogger, ByVal methodStr As String) As LogContext(Of T)
#If Not DEBUG Then
            ' Nothing in Release builds, so a LogResult call on the returned context must be
            ' guarded there.
            Return Nothing
#End If
            Return logger.logCore(Of T)(LogVerbosity.method, methodStr)
        End Function

        <Extension()>
        Public Function LogMethod(Of T)(logger As AdvancedLogger, ByVal methodStr As String, ParamArray arguments As String()) As LogContext(Of T)
            Return logger.logCore(Of T)(LogVerbosity.method, methodStr, arguments:=arguments)
        End Function

        ''' <summary>
        ''' Will call LogMethodCompact regardles of the verbosity. Intended to using in method that log single huge data item.
        ''' </summary>
        <Extension()>
        Public Function LogMethodCompact(Of T)(logger As AdvancedLogger, ByVal methodStr As String) As LogContext(Of T)
            Return logger.logCore(Of T)(LogVerbosity.methodCompact, methodStr)
        End Function

        <Extension()>
        Public Function LogMethodCompact(Of T)(logger As AdvancedLogger, ByVal methodStr As String, ParamArray arguments As String()) As LogContext(Of T)
            Return logger.logCore(Of T)(LogVerbosity.methodCompact, methodStr, arguments:=arguments)
        End Function

        <Extension()>
        Public Function LogMethodCompactDebugOnly(Of T)(logger As AdvancedLogger, ByVal methodStr As String, ParamArray arguments As String()) As LogContext(Of T)
#If Not Debug Then
            Return Nothing
#End If
            Return logger.logCore(Of T)(LogVerbosity.methodCompact, methodStr, arguments:=arguments)
        End Function

        <Extension()>
        Public Function LogMethodFull(Of T)(logger As AdvancedLogger, ByVal methodStr As String, ByVal objectStr As String, ByVal stateStr As String, ParamArray arguments As String()) As LogContext(Of T)
            Return logger.logCore(Of T)(LogVerbosity.method, methodStr, objectStr, stateStr, arguments:=arguments)
        End Function

        <Extension()>
        Public Function LogMethodFullDebugOnly(Of T)(logger As AdvancedLogger, ByVal methodStr As String, ByVal objectStr As String, ByVal stateStr As String, ParamArray arguments As String()) As LogContext(Of T)
#If Not Debug Then
            Return Nothing
#End If
            Return logger.logCore(Of T)(LogVerbosity.method, methodStr, objectStr, stateStr, arguments:=arguments)
        End Function

        <Extension()>
        Public Function LogMethodFullCompact(Of T)(logger As AdvancedLogger, ByVal methodStr As String, ByVal objectStr As String, ByVal stateStr As String, ParamArray arguments As String()) As LogContext(Of T)
            Return logger.logCore(Of T)(LogVerbosity.methodCompact, methodStr, objectStr, stateStr, arguments:=arguments)
        End Function

        ''' <summary>
        ''' AdvancedLogger extension method to produce LogContext and LogMethod
        ''' </summary>
        <Extension()>
        Public Function LoggedBy(Of T)(resultValue As T, logger As AdvancedLogger, ByVal methodStr As String) As T
            ' resultValue is evaluated before this call, so LogResult opens and closes the context
            ' at once. The timing covers only the logging, not the work that produced the value.
            ' Example: Return LoadUsers().LoggedBy(logger, "LoadUsers").
            Return logger.logCore(Of T)(LogVerbosity.method, methodStr, ignoreLoggingOptions:=True).LogResult(resultValue)
        End Function

        ''' <summary>
        ''' AdvancedLogger extension method to produce LogContext and LogMethod
        ''' </summary>
        <Extension()>
        Public Function LoggedBy(Of T)(resultValue As T, logger As AdvancedLogger, ByVal methodStr As String, ParamArray arguments As String()) As T
            Return logger.logCore(Of T)(LogVerbosity.method, methodStr, arguments:=arguments, ignoreLoggingOptions:=True).LogResult(resultValue)
        End Function
#End Region

    End Module

End Namespace
