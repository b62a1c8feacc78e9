' Lets any ILoggerHost open logged method contexts and log return values without handling its
' logger directly. Each method resolves the active logger through GetActiveLogger, which yields
' Nothing when the host reports LoggerSuppressed; then the method returns Nothing, or for LoggedBy
' the value unchanged. Otherwise FormatMethodCall prefixes the method name with the host's type
' name, plus " (async)" for the async variants, and the call goes to the AdvancedLogger method of
' the same name. Callers must therefore allow for a Nothing context.
Imports System.Runtime.CompilerServices

Namespace Logging
Public Module ILoggerHostExtension

    ''' <summary>
    ''' Verkrijgt de active logger voor de host
    ''' </summary>
    ''' <param name="host"></param>
    ''' <returns></returns>
    ''' <remarks>Is een workaround voor de constraint in het bijsluiten van loggers via generics.
    ''' Je kunt in Generic Type Constraints niet meegeven dat het type moet voldoen aan zowel een interface als een type parameter.</remarks>
    <Extension()> _
    Private Function GetActiveLogger(ByVal host As ILoggerHost) As AdvancedLogger
        ' Suppression wins over an assigned logger, so a suppressed host logs nothing even when
        ' SILogger is set.
        Return If(host.LoggerSuppressed, Nothing, host.SILogger)
    End Function

    <Extension()> _
    Public Function LogMethod(ByVal host As ILoggerHost, methodStr As String) As LogContext
        ' Example: a host of type OrderService and "Save" open a context named
        ' "OrderService.Save"; a suppressed host or one without a logger gets Nothing, so callers
        ' check before using the context.
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethod(FormatMethodCall(host, methodStr)))
    End Function
    <Extension()> _
   Public Function LogMethodDebugOnly(ByVal host As ILoggerHost, methodStr As String) As LogContext
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethodDebugOnly(FormatMethodCall(host, methodStr)))
    End Function

    <Extension()> _
   Public Function LogMethodAsync(ByVal host As ILoggerHost, methodStr As String) As LogContext
        ' Only the name differs for async calls: the suffix gives names such as "OrderService.Load
        ' (async)".
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethodAsync(FormatMethodCall(host, methodStr, True)))
    End Function
    <Extension()> _
    Public Function LogMethod(ByVal host As ILoggerHost, methodStr As String, ParamArray arguments As String()) As LogContext
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethod(FormatMethodCall(host, methodStr), arguments))
    End Function


    <Extension()> _
    Public Function LogMethodAsync(ByVal host As ILoggerHost, methodStr As String, threadName As String, ParamArray arguments As String()) As LogContext
        ' threadName and arguments go through unchanged to the logger's LogMethodAsync.
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethodAsync(FormatMethodCall(host, methodStr, True), threadName, arguments))
    End Function

    <Extension()> _
Public Function LogMethodAsyncDebugOnly(ByVal host As ILoggerHost, methodStr As String, threadName As String, ParamArray arguments As String()) As LogContext
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethodAsyncDebugOnly(FormatMethodCall(host, methodStr, True), threadName, arguments))
    End Function

    <Extension()> _
    Public Function LogMethodFull(ByVal host As ILoggerHost, methodStr As String, objectStr As String, stateStr As String, ParamArray arguments As String()) As LogContext
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethodFull(FormatMethodCall(host, methodStr), objectStr, stateStr, arguments))
    End Function
    <Extension()> _
    Public Function LogMethodFullAsync(ByVal host As ILoggerHost, methodStr As String, objectStr As String, stateStr As String, ParamArray arguments As String()) As LogContext
        ' Differs from LogMethodFull only in the " (async)" suffix; the context is opened by the
        ' same AdvancedLogger.LogMethodFull call.
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethodFull(FormatMethodCall(host, methodStr, True), objectStr, stateStr, arguments))
    End Function

    <Extension()> _
    Public Function LogMethod(Of T)(ByVal host As ILoggerHost, methodStr As String) As LogContext(Of T)
        ' The generic variants return LogContext(Of T), typed for the value the logged method
        ' returns.
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethod(Of T)(FormatMethodCall(host, methodStr)))
    End Function

    <Extension()> _
    Public Function LogMethodCompact(Of T)(ByVal host As ILoggerHost, methodStr As String) As LogContext(Of T)
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethodCompact(Of T)(FormatMethodCall(host, methodStr)))
    End Function

    <Extension()> _
    Public Function LogMethod(Of T)(ByVal host As ILoggerHost, methodStr As String, ParamArray arguments As String()) As LogContext(Of T)
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethod(Of T)(FormatMethodCall(host, methodStr), arguments))
    End Function

    <Extension()> _
   Public Function LogMethodCompact(Of T)(ByVal host As ILoggerHost, methodStr As String, ParamArray arguments As String()) As LogContext(Of T)
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethodCompact(Of T)(FormatMethodCall(host, methodStr), arguments))
    End Function

    <Extension()> _
    Public Function LogMethodFull(Of T)(ByVal host As ILoggerHost, methodStr As String, objectStr As String, stateStr As String, ParamArray arguments As String()) As LogContext(Of T)
        Return If(host.GetActiveLogger Is Nothing, Nothing, host.GetActiveLogger.LogMethodFull(Of T)(FormatMethodCall(host, methodStr), objectStr, stateStr, arguments))
    End Function
    ''' <summary>
    ''' host.GetType gives the runtime type, so a subclass used as host reports the subclass name,
    ''' and generic hosts read as "Name(Of Arg)".
    ''' </summary>
    Private Function FormatMethodCall(ByVal host As ILoggerHost, methodStr As String, Optional isAsync As Boolean = False) As String
        ' Example: a LicenseManager host and "Load" give "LicenseManager.Load", or "LicenseManager.Load (async)".
        Return host.GetType.ToLogFriendlyName & "." & methodStr & If(isAsync, " (async)", "")
    End Function

    ''' <summary>
    ''' Voert 'return expr LoggedBy host from method methodStr' uit 
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="resultValue"></param>
    ''' <param name="host"></param>
    ''' <param name="methodStr"></param>
    ''' <returns></returns>
    <Extension()> _
    Public Function LoggedBy(Of T)(resultValue As T, host As ILoggerHost, methodStr As String) As T
        ' With no active logger the value comes back untouched and nothing is logged; otherwise
        ' the result of the logger-taking LoggedBy overload is returned under the prefixed method
        ' name.
        Return If(host.GetActiveLogger Is Nothing, resultValue, resultValue.LoggedBy(host.GetActiveLogger, FormatMethodCall(host, methodStr)))
    End Function

    ''' <summary>
    ''' Voert LoggedBy(Of T1)(resultValue As T1, host As ILoggerHost) uit met een gelogde methode call
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="resultValue"></param>
    ''' <param name="host"></param>
    ''' <param name="methodStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Extension()> _
    Public Function LoggedBy(Of T)(resultValue As T, host As ILoggerHost, methodStr As String, ParamArray arguments As String()) As T
        ' Same as the overload above, with the arguments passed on for the logged call.
        Return If(host.GetActiveLogger Is Nothing, resultValue, resultValue.LoggedBy(host.GetActiveLogger, FormatMethodCall(host, methodStr), arguments))
    End Function

End Module
End Namespace
