Imports Gurock.SmartInspect
Imports System.Runtime.CompilerServices
Namespace Logging

''' <summary>
''' Instance fields configure one logger, but the Shared fields (main, mainApplication, SI_LogFolder
''' and the method stack map) exist once per AppDomain and are shared by every AdvancedLogger.
''' </summary>
Public Class AdvancedLogger

    '''<summary>
    ''' Whether to log The SOAP output (XML to request data)
    ''' </summary>
    ''' <remarks></remarks>
    Public WriteSOAPout_Enabled As Boolean
    ''' <summary>
    ''' Whether to log the SOAP input (XML to response data)
    ''' </summary>
    ''' <remarks></remarks>
    Public WriteSOAPin_Enabled As Boolean
    ''' <summary>
    ''' Private, so code outside the class cannot switch buffering directly.
    ''' </summary>
    Private SOAPbuffer_Enabled As Boolean
    ''' <summary>
    ''' The buffer with data to write when nedded 
    ''' </summary>
    ''' <remarks></remarks>
    Private SOAPbuffer As System.Text.StringBuilder
    ''' <summary>
    ''' Only writes to info what is described in the user settings
    ''' </summary>
    ''' <remarks></remarks>
    Public Info_Enabled As Boolean
    ''' <summary>
    ''' the main smart inspect component
    ''' </summary>
    ''' <remarks></remarks>
    Public si As SmartInspect

    ''' <summary>
    ''' the main session
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared main As Session = Nothing
    ''' <summary>
    ''' the main smartinstpect instance
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared mainApplication As SmartInspect = Nothing
    ''' <summary>
    ''' the current session
    ''' </summary>
    ''' <remarks></remarks>
    Public currentSession As Session
    ''' <summary>
    ''' The current session id
    ''' </summary>
    ''' <remarks></remarks>
    Public currentSessionID As Integer
    ''' <summary>
    ''' The name of the called application
    ''' </summary>
    ''' <remarks></remarks>
    Public ApplicationName As String

    Private _EnableLogger As Boolean

    ''' <summary>
    ''' Shared by all loggers. ConcurrentDictionary guards only adding and finding entries. A
    ''' Stack(Of T) is not synchronised, so pushes and pops on one stack must not run concurrently.
    ''' </summary>
    Private Shared _threadSafeMethodStacks As New System.Collections.Concurrent.ConcurrentDictionary(Of Integer, Stack(Of MethodCallInfo))


    ''' <summary>
    ''' Shared: setting it through one instance changes it for every logger in the process.
    ''' </summary>
    Public Shared SI_LogFolder As String = ""
    Private passwordFields As List(Of String)
    Public ReadOnly Property CurrentMethodStack As Stack(Of MethodCallInfo)
        Get
            Return Nothing
        End Get
    End Property
    Public Sub New(_ApplicationName As String)
    End Sub
    Public Sub New(appName As String, filePath As String)
    End Sub
    ''' <summary>
    ''' VB compiles optional defaults into each call site, so callers must be rebuilt when these
    ''' defaults change.
    ''' </summary>
    Public Sub New(existingSI As SmartInspect, sessionName As String, Optional color As Integer = 0, Optional enablelogger As Boolean = True)
    End Sub
    Public Sub Dispose()
    End Sub
    Public Sub Write(str As String)
    End Sub
    Public Sub Debug(str As String)
    End Sub
    Public Sub DebugEnterMethod(MethodStr As String)
    End Sub
    Public Sub DebugLeaveMethod(success As Boolean)
    End Sub
    ''' <summary>
    ''' A call with no arguments binds here and passes "notset", not to the Boolean overload.
    ''' </summary>
    Public Sub DebugLeaveMethod(Optional MethodStr As String = "notset")
    End Sub
    Public Sub DeleteLogFile()
    End Sub
    Public Function LogException(ex As Exception, Optional MethodStr As String = "notset") As Exception
        Return ex
    End Function

    ''' <summary>
    ''' LogException(ex) alone always binds to the overload above, because this one needs its
    ''' Boolean.
    ''' </summary>
    Public Sub LogException(ex As Exception, suppressErrorIcon As Boolean)
    End Sub

    Public Sub EnterMethod(methodStr As String)
    End Sub

    Public Sub EnterThread(methodStr As String)
    End Sub
    Public Sub LeaveThread(methodStr As String)
    End Sub
    ''' <summary>
    ''' With no extra arguments, arguments is an empty array rather than Nothing, unless a caller
    ''' passes Nothing explicitly.
    ''' </summary>
    Public Function GetMethodCallText(methodStr As String, objectStr As String, stateStr As String, ParamArray arguments As String()) As String
        Return Nothing
    End Function

    Public Sub EnterMethod(methodStr As String, objectStr As String, stateStr As String, ParamArray arguments As String())
    End Sub
    Public Sub LogExceptionLeaveMethod(ex As Exception, Optional MethodStr As String = "notset")
    End Sub
    Public Sub LeaveMethod()
    End Sub
    Public Sub LeaveMethod(success As Boolean)
    End Sub
    Public Sub LeaveMethod(success As Boolean, reason As String)
    End Sub
    ''' <summary>
    ''' A String argument picks this overload; a Boolean picks LeaveMethod(success).
    ''' </summary>
    Public Sub LeaveMethod(returnValue As String)
    End Sub
    Public Sub leaveMethodInternal(Optional resultMessage As String = "", Optional methodStr As String = "notset")
    End Sub
    Public Sub LogError(ErrorStr As String)
    End Sub
    ''' <summary>
    ''' LogError(msg) alone binds to the single-parameter overload above.
    ''' </summary>
    Public Sub LogError(errorMsg As String, suppressErrorIcon As Boolean)
    End Sub
    Public Sub LogErrorUser(ErrorStr As String)
    End Sub
    Public Sub LogFatal(FatalErrorStr As String)
    End Sub
    Public Sub LogErrorLeaveMethod(ErrorStr As String)
    End Sub
    Public Sub LogWarning(ErrorStr As String)
    End Sub
    Public Sub LogWarning(errorMsg As String, suppressWarningIcon As Boolean)
    End Sub
    Public Sub LogAssert(condition As Boolean, ErrorStr As String)
    End Sub
    Public Sub LogStringAttention(msg As String)
    End Sub
    Public Sub LogStringAttentionLeave(msg As String)
    End Sub
    Public Sub LogString(msg As String)
    End Sub
    ''' <summary>
    ''' Friend, so it is visible only inside this assembly, unlike the other logging members.
    ''' </summary>
    Friend Sub Watch(Of T)(name As String, target As T, Optional textSelector As Func(Of T, String) = Nothing)
    End Sub
    Public Sub LogValue(Of T)(value As T, name As String)
    End Sub
    Public Sub LogConditional(condition As Boolean, message As String)
    End Sub
    Public Sub LogConditional(condition As Func(Of Boolean), message As String)
    End Sub
    ''' <summary>
    ''' Every tuple in one call must share the same T.
    ''' </summary>
    Public Sub LogValues(Of T)(ParamArray values As Tuple(Of T, String)())
    End Sub
    Public Sub LogFormattedString(text As String, ParamArray objects As Object())
    End Sub
    Public Sub LogFormattedError(text As String, ParamArray objects As Object())
    End Sub
    Public Sub LogFormattedWarning(text As String, ParamArray objects As Object())
    End Sub
    Public Sub LogFormattedFatal(text As String, ParamArray objects As Object())
    End Sub
    Public Sub LogObject(msg As String, obj As Object)
    End Sub
    Public Sub LogSeparator()
    End Sub
    Public Sub LogXML(title As String, XMLString As String)
    End Sub
    Public Sub LogData(data As String, message As String)
    End Sub
    Public Sub LogOutput(Of T)(data As IEnumerable(Of T), description As String, Optional dumper As Func(Of IEnumerable(Of T), String) = Nothing)
    End Sub
    Public Sub LogSOAPout(XMLString As String, Optional URL As String = "")
    End Sub
    Public Sub LogSOAPin(XMLString As String, Optional URL As String = "")
    End Sub
    Public Sub WriteSOAPout(str As String)
    End Sub
    Public Sub WriteSOAPin(str As String)
    End Sub
    Public Sub SOAPbufferClear()
    End Sub
    Public Sub SOAPbufferEnable(onoff As Boolean)
    End Sub
    Public Sub SOAPbufferWrite2Log()
    End Sub
    Public Sub ResetCallStack()
    End Sub
    ''' <summary>
    ''' Shared, so it can be called without an instance. The logger parameter defaults to Nothing.
    ''' </summary>
    Public Shared Sub LogShared(msg As String, functionName As String, Optional logger As AdvancedLogger = Nothing)
    End Sub

    Public Shared Sub LogSharedEx(ex As Exception, Optional functionName As String = "", Optional logger As AdvancedLogger = Nothing)
    End Sub
    Public sg_IO As New IOHelpers
    Public sg_HTML As New HtmlFuncs
    Public Sub Info(str As String)
    End Sub
    Public Sub Warning(str As String)
    End Sub
    Public Sub Warning(ex As Exception)
    End Sub
    Public Sub Warn(str As String)
    End Sub
    Public Sub [Error](str As String)
    End Sub
    Public Sub [Error](ex As Exception)
    End Sub
    Public Sub LLHeader(msg As String, level As Integer)
    End Sub
    Public Function logCore(verbosity As LogVerbosity, methodStr As String, silent As Boolean) As LogContext
        Return Nothing
    End Function
    Public Function logCore(verbosity As LogVerbosity, methodStr As String, Optional objectStr As String = "", Optional stateStr As String = "",
                            Optional threadName As String = Nothing, Optional ignoreLoggingOptions As Boolean = False, Optional arguments As String() = Nothing) As LogContext
        Return Nothing
    End Function
    Public Function logCore(Of T)(verbosity As LogVerbosity, methodStr As String, Optional objectStr As String = "", Optional stateStr As String = "",
                            Optional threadName As String = Nothing, Optional ignoreLoggingOptions As Boolean = False, Optional arguments As String() = Nothing) As LogContext(Of T)
        Return Nothing
    End Function
    Private Function IsLoggerEnabled() As Boolean
        Return True
    End Function
    Private Function ToSecureLogString(logStrRaw As String) As String
        Return Nothing
    End Function
End Class
End Namespace
