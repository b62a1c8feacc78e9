' Wraps a SmartInspect session with method-level call tracing, leveled messages, buffered SOAP
' logging and password masking. Every write first passes IsLoggerEnabled, and every text an
' instance method sends to the session goes through ToSecureLogString. EnterMethod pushes a timed
' MethodCallInfo onto a stack kept per managed thread in a Shared dictionary. Each LeaveMethod
' variant ends in leaveMethodInternal, which pops that entry and appends the elapsed time, so
' enter and leave calls must pair up on the same thread. The first logger built from an
' application name becomes the Shared main session that LogShared and LogSharedEx fall back to,
' and the logCore overloads turn Info_Enabled and a verbosity into options for the LogContext
' objects they create.
Imports Gurock.SmartInspect
Imports System.Runtime.CompilerServices
Namespace Logging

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
    ''' Off by default; while it is on, LogSOAPout and LogSOAPin append to SOAPbuffer instead of
    ''' writing, until SOAPbufferWrite2Log flushes the buffer.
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
    ''' the main SmartInspect instance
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

    ''' <summary>
    ''' Set by the constructor and cleared by Dispose; IsLoggerEnabled also needs si.Enabled, so
    ''' either switch stops every session write of this logger.
    ''' </summary>
    Private _EnableLogger As Boolean

    ''' <summary>
    ''' Keyed by managed thread id and Shared, so all AdvancedLogger instances on one thread push
    ''' and pop the same stack; ResetCallStack only clears a stack, it does not remove the entry.
    ''' </summary>
    Private Shared _threadSafeMethodStacks As New System.Collections.Concurrent.ConcurrentDictionary(Of Integer, Stack(Of MethodCallInfo))


    ''' <summary>
    ''' When empty, the name-only constructor puts the .sil file in the system temp folder.
    ''' </summary>
    Public Shared SI_LogFolder As String = ""
    ''' <summary>
    ''' Field names masked by ToSecureLogString; matching ignores case and needs whole words, so
    ''' "pwd" also catches "PWD" but not "pwdHash".
    ''' </summary>
    Private passwordFields As List(Of String)
    Public ReadOnly Property CurrentMethodStack As Stack(Of MethodCallInfo)
        Get
            ' GetOrAdd creates an empty stack the first time a thread asks, so callers never get
            ' Nothing here.
            Return _threadSafeMethodStacks.GetOrAdd(System.Threading.Thread.CurrentThread.ManagedThreadId, Function(id) New Stack(Of MethodCallInfo))
        End Get
    End Property
    Public Sub New(_ApplicationName As String)
        ' Example: with SI_LogFolder empty and the name "Billing", the file is "Billing.sil" in
        ' the temp path; the chained constructor then creates the SmartInspect instance.
        Me.New(_ApplicationName, IO.Path.Combine(If(SI_LogFolder = "", IO.Path.GetTempPath, SI_LogFolder), _ApplicationName & ".sil"))
    End Sub
    Public Sub New(appName As String, filePath As String)
        ' The chained Me.New has to come first, so si and currentSession exist before the Shared
        ' fallback below copies them.
        Me.New(New SmartInspect(appName) With {.FileName = filePath, .Enabled = True}, appName)
        ' Only the first logger created through this path fills main and mainApplication; later
        ' ones leave them pointing at the first. The constructor taking an existing SmartInspect
        ' never sets them.
        If mainApplication Is Nothing Then
            mainApplication = si
            main = currentSession
        End If
    End Sub
    ''' <summary>
    ''' Shares the given SmartInspect instance and adds a new session named sessionName to it; color
    ''' is an ARGB integer, and 0 keeps the session's default color.
    ''' </summary>
    Public Sub New(existingSI As SmartInspect, sessionName As String, Optional color As Integer = 0, Optional enablelogger As Boolean = True)
        si = existingSI
        ApplicationName = si.AppName
        currentSession = si.AddSession(sessionName)
        If color <> 0 Then currentSession.Color = System.Drawing.Color.FromArgb(color)
        _EnableLogger = enablelogger
        Info_Enabled = True
        SOAPbuffer = New System.Text.StringBuilder
        passwordFields = New List(Of String) From {"password", "passwd", "pwd"}
    End Sub
    ''' <summary>
    ''' Only stops this logger's writes and deactivates its session; the SmartInspect instance and
    ''' the Shared main session stay as they are.
    ''' </summary>
    Public Sub Dispose()
        _EnableLogger = False
        currentSession.Active = False
    End Sub
    Public Sub Write(str As String)
        If IsLoggerEnabled() Then currentSession.LogMessage(ToSecureLogString(str))
    End Sub
    Public Sub Debug(str As String)
        If IsLoggerEnabled() Then currentSession.LogDebug(ToSecureLogString(str))
    End Sub
    Public Sub DebugEnterMethod(MethodStr As String)
        EnterMethod(MethodStr)
    End Sub
    Public Sub DebugLeaveMethod(success As Boolean)
        LeaveMethod(success)
    End Sub
    ''' <summary>
    ''' Pops the top stack entry like LeaveMethod, but logs MethodStr as the name when one is given.
    ''' </summary>
    Public Sub DebugLeaveMethod(Optional MethodStr As String = "notset")
        leaveMethodInternal(methodStr:=MethodStr)
    End Sub
    Public Sub DeleteLogFile()
        If IO.File.Exists(si.FileName) Then IO.File.Delete(si.FileName)
    End Sub
    Public Function LogException(ex As Exception, Optional MethodStr As String = "notset") As Exception
        ' Title and data are masked, so no password of the exception's message reaches the file.
        If IsLoggerEnabled() Then currentSession.LogCustomText(ToSecureLogString(If(MethodStr = "notset", "", MethodStr & ": ") & ex.GetType.Name & ": " & ex.Message),
                                                              ToSecureLogString(ex.ToString), LogEntryType.Error, ViewerId.Data)
        ' Returning the exception lets a caller log and rethrow in one statement, as in Throw
        ' logger.LogException(ex).
        Return ex
    End Function

    ''' <summary>
    ''' With suppressErrorIcon the same masked title and details go out as a plain text entry
    ''' instead of an error entry.
    ''' </summary>
    Public Sub LogException(ex As Exception, suppressErrorIcon As Boolean)
        If Not suppressErrorIcon Then
            LogException(ex)
        ElseIf IsLoggerEnabled() Then
            currentSession.LogText(ToSecureLogString(ex.GetType.Name & ": " & ex.Message), ToSecureLogString(ex.ToString))
        End If
    End Sub

    Public Sub EnterMethod(methodStr As String)
        ' The stopwatch starts before the push and the session write, so the time
        ' leaveMethodInternal reports also covers that logging work.
        Dim callInfo As New MethodCallInfo(methodStr)
        callInfo.StopWatch.Start()
        ' Pushed even while logging is off, so enter and leave stay paired if logging is switched
        ' on in between.
        CurrentMethodStack.Push(callInfo)
        If IsLoggerEnabled() Then currentSession.EnterMethod(ToSecureLogString(callInfo.MethodName))
    End Sub

    Public Sub EnterThread(methodStr As String)
        If IsLoggerEnabled() Then currentSession.EnterThread(ToSecureLogString(methodStr))
    End Sub
    Public Sub LeaveThread(methodStr As String)
        If IsLoggerEnabled() Then currentSession.LeaveThread(ToSecureLogString(methodStr))
    End Sub
    Public Function GetMethodCallText(methodStr As String, objectStr As String, stateStr As String, ParamArray arguments As String()) As String
        ' Example: ("Save", "order", "new", "id=1") gives "order.Save(id=1) [new]".
        Return If(String.IsNullOrEmpty(objectStr), "", objectStr & ".") & methodStr &
               "(" & String.Join(", ", If(arguments, New String() {})) & ")" &
               If(String.IsNullOrEmpty(stateStr), "", " [" & stateStr & "]")
    End Function

    Public Sub EnterMethod(methodStr As String, objectStr As String, stateStr As String, ParamArray arguments As String())
        EnterMethod(GetMethodCallText(methodStr, objectStr, stateStr, arguments))
    End Sub
    Public Sub LogExceptionLeaveMethod(ex As Exception, Optional MethodStr As String = "notset")
        LogException(ex, MethodStr)
        ' The exception is logged before the pop, so it appears inside the method's block; the
        ' leave text then reads "failed: " plus the message.
        leaveMethodInternal("failed: " & ex.Message, MethodStr)
    End Sub
    Public Sub LeaveMethod()
        leaveMethodInternal()
    End Sub
    Public Sub LeaveMethod(success As Boolean)
        leaveMethodInternal(If(success, "succeeded", "failed"))
    End Sub
    Public Sub LeaveMethod(success As Boolean, reason As String)
        leaveMethodInternal(If(success, "succeeded", "failed") & ": " & reason)
    End Sub
    Public Sub LeaveMethod(returnValue As String)
        leaveMethodInternal("returned " & returnValue)
    End Sub
    Public Sub leaveMethodInternal(Optional resultMessage As String = "", Optional methodStr As String = "notset")
        ' Leaves the method on top of this thread's stack; methodStr, when given, names it instead.
        Dim callInfo As MethodCallInfo = If(CurrentMethodStack.Count > 0, CurrentMethodStack.Pop, Nothing)
        ' Precedence for the name: an explicit methodStr, then the popped entry, then "n.a." for
        ' an empty stack.
        Dim name = If(methodStr <> "notset", methodStr, If(callInfo Is Nothing, "n.a.", callInfo.MethodName))
        Dim text = name & If(String.IsNullOrEmpty(resultMessage), "", " - " & resultMessage)
        ' Example: EnterMethod("Load") and, 12 ms later, LeaveMethod(True) log "Load - succeeded
        ' (12 ms)"; with an empty stack the text is "n.a. - succeeded" with no time.
        If callInfo IsNot Nothing Then text &= " (" & callInfo.StopWatch.ElapsedMilliseconds & " ms)"
        If IsLoggerEnabled() Then currentSession.LeaveMethod(ToSecureLogString(text))
    End Sub
    Public Sub LogError(ErrorStr As String)
        If IsLoggerEnabled() Then currentSession.LogError(ToSecureLogString(ErrorStr))
    End Sub
    Public Sub LogError(errorMsg As String, suppressErrorIcon As Boolean)
        ' With suppressErrorIcon the text goes out as an ordinary message, without the error
        ' level.
        If suppressErrorIcon Then LogString(errorMsg) Else LogError(errorMsg)
    End Sub
    Public Sub LogErrorUser(ErrorStr As String)
        LogError("User error: " & ErrorStr)
    End Sub
    Public Sub LogFatal(FatalErrorStr As String)
        If IsLoggerEnabled() Then currentSession.LogFatal(ToSecureLogString(FatalErrorStr))
    End Sub
    Public Sub LogErrorLeaveMethod(ErrorStr As String)
        LogError(ErrorStr)
        leaveMethodInternal("failed: " & ErrorStr)
    End Sub
    Public Sub LogWarning(ErrorStr As String)
        If IsLoggerEnabled() Then currentSession.LogWarning(ToSecureLogString(ErrorStr))
    End Sub
    Public Sub LogWarning(errorMsg As String, suppressWarningIcon As Boolean)
        If suppressWarningIcon Then LogString(errorMsg) Else LogWarning(errorMsg)
    End Sub
    Public Sub LogAssert(condition As Boolean, ErrorStr As String)
        If IsLoggerEnabled() Then currentSession.LogAssert(condition, ToSecureLogString(ErrorStr))
    End Sub
    Public Sub LogStringAttention(msg As String)
        LogString("ATTENTION: " & msg)
    End Sub
    Public Sub LogStringAttentionLeave(msg As String)
        LogStringAttention(msg)
        ' Leaves whatever method is on top of this thread's stack, whichever logger pushed it.
        leaveMethodInternal()
    End Sub
    Public Sub LogString(msg As String)
        If IsLoggerEnabled() Then currentSession.LogMessage(ToSecureLogString(msg))
    End Sub
    Friend Sub Watch(Of T)(name As String, target As T, Optional textSelector As Func(Of T, String) = Nothing)
        ' A textSelector wins over ToString; a null target without a selector shows as "Nothing".
        Dim text = If(textSelector IsNot Nothing, textSelector(target), If(target Is Nothing, "Nothing", target.ToString))
        If IsLoggerEnabled() Then currentSession.Watch(name, ToSecureLogString(text))
    End Sub
    Public Sub LogValue(Of T)(value As T, name As String)
        ' Example: LogValue(5, "count") logs "count = 5"; masking happens later in LogString.
        LogString(name & " = " & If(value Is Nothing, "Nothing", value.ToString))
    End Sub
    Public Sub LogConditional(condition As Boolean, message As String)
        If condition Then LogString(message)
    End Sub
    Public Sub LogConditional(condition As Func(Of Boolean), message As String)
        If condition() Then LogString(message)
    End Sub
    Public Sub LogValues(Of T)(ParamArray values As Tuple(Of T, String)())
        For Each v In values
            LogValue(v.Item1, v.Item2)
        Next
    End Sub
    Public Sub LogFormattedString(text As String, ParamArray objects As Object())
        ' String.Format throws a FormatException when text has more placeholders than objects,
        ' before anything is logged.
        LogString(String.Format(text, objects))
    End Sub
    Public Sub LogFormattedError(text As String, ParamArray objects As Object())
        LogError(String.Format(text, objects))
    End Sub
    Public Sub LogFormattedWarning(text As String, ParamArray objects As Object())
        LogWarning(String.Format(text, objects))
    End Sub
    Public Sub LogFormattedFatal(text As String, ParamArray objects As Object())
        LogFatal(String.Format(text, objects))
    End Sub
    Public Sub LogObject(msg As String, obj As Object)
        ' A null obj passes Nothing as the object text instead of calling ToString on it.
        If IsLoggerEnabled() Then currentSession.LogObject(ToSecureLogString(msg), If(obj Is Nothing, Nothing, ToSecureLogString(obj.ToString)))
    End Sub
    Public Sub LogSeparator()
        If IsLoggerEnabled() Then currentSession.LogSeparator()
    End Sub
    Public Sub LogXML(title As String, XMLString As String)
        If IsLoggerEnabled() Then currentSession.LogSource(ToSecureLogString(title), ToSecureLogString(XMLString))
    End Sub
    Public Sub LogData(data As String, message As String)
        If IsLoggerEnabled() Then currentSession.LogText(ToSecureLogString(message), ToSecureLogString(data))
    End Sub
    Public Sub LogOutput(Of T)(data As IEnumerable(Of T), description As String, Optional dumper As Func(Of IEnumerable(Of T), String) = Nothing)
        ' Without a dumper the items are rendered by the Dump extension with one item per line.
        LogData(If(dumper Is Nothing, data.Dump(delimiter:=Environment.NewLine), dumper(data)), description)
    End Sub
    Public Sub LogSOAPout(XMLString As String, Optional URL As String = "")
        ' Returns before the title is built when the flag is off, so nothing is buffered either.
        If Not WriteSOAPout_Enabled Then Return
        Dim title = "SOAP out" & If(URL = "", "", " to " & URL)
        ' While buffering, title and XML are appended unmasked; masking happens only when
        ' SOAPbufferWrite2Log passes the buffer through LogXML.
        If SOAPbuffer_Enabled Then SOAPbuffer.AppendLine(title).AppendLine(XMLString) Else LogXML(title, XMLString)
    End Sub
    Public Sub LogSOAPin(XMLString As String, Optional URL As String = "")
        If Not WriteSOAPin_Enabled Then Return
        Dim title = "SOAP in" & If(URL = "", "", " from " & URL)
        If SOAPbuffer_Enabled Then SOAPbuffer.AppendLine(title).AppendLine(XMLString) Else LogXML(title, XMLString)
    End Sub
    Public Sub WriteSOAPout(str As String)
        LogSOAPout(str)
    End Sub
    Public Sub WriteSOAPin(str As String)
        LogSOAPin(str)
    End Sub
    Public Sub SOAPbufferClear()
        SOAPbuffer.Clear()
    End Sub
    Public Sub SOAPbufferEnable(onoff As Boolean)
        SOAPbuffer_Enabled = onoff
    End Sub
    Public Sub SOAPbufferWrite2Log()
        ' Writes the whole buffer as one source entry, even when it is empty, and then clears it.
        LogXML("SOAP buffer", SOAPbuffer.ToString)
        SOAPbuffer.Clear()
    End Sub
    Public Sub ResetCallStack()
        ' Clears only the calling thread's stack, which every logger on that thread shares.
        CurrentMethodStack.Clear()
    End Sub
    ''' <summary>
    ''' Uses the given logger if there is one, else writes straight to the Shared main session,
    ''' which skips IsLoggerEnabled and password masking; with neither, nothing is logged.
    ''' </summary>
    Public Shared Sub LogShared(msg As String, functionName As String, Optional logger As AdvancedLogger = Nothing)
        If logger IsNot Nothing Then
            logger.LogString(functionName & ": " & msg)
        ElseIf main IsNot Nothing Then
            main.LogMessage(functionName & ": " & msg)
        End If
    End Sub

    Public Shared Sub LogSharedEx(ex As Exception, Optional functionName As String = "", Optional logger As AdvancedLogger = Nothing)
        If logger IsNot Nothing Then
            ' An empty name maps to "notset", so LogException leaves out the method prefix.
            logger.LogException(ex, If(functionName = "", "notset", functionName))
        ElseIf main IsNot Nothing Then
            ' An empty functionName passes Nothing as the title; otherwise the title is the
            ' function name followed by the message.
            main.LogException(ex, If(functionName = "", Nothing, functionName & ": " & ex.Message))
        End If
    End Sub
    Public sg_IO As New IOHelpers
    Public sg_HTML As New HtmlFuncs
    Public Sub Info(str As String)
        ' Example: with Info_Enabled False, Info writes nothing, while a direct LogString call
        ' still would.
        If Info_Enabled Then LogString(str)
    End Sub
    Public Sub Warning(str As String)
        LogWarning(str)
    End Sub
    Public Sub Warning(ex As Exception)
        LogWarning(ex.GetType.Name & ": " & ex.Message)
    End Sub
    Public Sub Warn(str As String)
        LogWarning(str)
    End Sub
    Public Sub [Error](str As String)
        LogError(str)
    End Sub
    Public Sub [Error](ex As Exception)
        LogException(ex)
    End Sub
    Public Sub LLHeader(msg As String, level As Integer)
        ' Level 1 is the top heading: a separator and the widest marks.
        If level <= 1 Then LogSeparator()
        ' Example: level 1 gives "===" after a separator, level 2 "==", level 3 and deeper "=";
        ' level 0 gives four marks plus a separator.
        Dim marks = New String("="c, Math.Max(1, 4 - level))
        LogString(marks & " " & msg & " " & marks)
    End Sub
    ''' <summary>
    ''' Opens the LogContext behind the LoggerExtension methods. silent gives a context that only
    ''' times; so does a context opened while Info_Enabled is off, unless ignoreLoggingOptions.
    ''' methodCompact leaves the arguments out; a threadName makes the context enter that thread.
    ''' </summary>
    Public Function logCore(verbosity As LogVerbosity, methodStr As String, silent As Boolean) As LogContext
        ' Opens a context for methodStr with no object, state, thread or arguments; silent goes
        ' straight into ContextOptions.
        Return New LogContext(Me, ContextOptions(silent, Nothing, False), methodStr, "", "", Nothing)
    End Function
    Public Function logCore(verbosity As LogVerbosity, methodStr As String, Optional objectStr As String = "", Optional stateStr As String = "",
                            Optional threadName As String = Nothing, Optional ignoreLoggingOptions As Boolean = False, Optional arguments As String() = Nothing) As LogContext
        ' The verbosity only filters the arguments, through ShownArguments.
        Return New LogContext(Me, ContextOptions(False, threadName, ignoreLoggingOptions), methodStr, objectStr, stateStr, threadName, ShownArguments(verbosity, arguments))
    End Function
    Public Function logCore(Of T)(verbosity As LogVerbosity, methodStr As String, Optional objectStr As String = "", Optional stateStr As String = "",
                            Optional threadName As String = Nothing, Optional ignoreLoggingOptions As Boolean = False, Optional arguments As String() = Nothing) As LogContext(Of T)
        Return New LogContext(Of T)(Me, ContextOptions(False, threadName, ignoreLoggingOptions), methodStr, objectStr, stateStr, threadName, ShownArguments(verbosity, arguments))
    End Function
    Private Function ContextOptions(silent As Boolean, threadName As String, ignoreLoggingOptions As Boolean) As LogContextOptions
        ' Example: Info_Enabled False and ignoreLoggingOptions False give Silent; adding the
        ' threadName "Worker" makes it Silent Or Threaded.
        Dim options = If(silent OrElse Not (Info_Enabled OrElse ignoreLoggingOptions), LogContextOptions.Silent, LogContextOptions.NewCallStackFrame)
        Return options Or If(threadName Is Nothing, LogContextOptions.None, LogContextOptions.Threaded)
    End Function
    Private Shared Function ShownArguments(verbosity As LogVerbosity, arguments As String()) As String()
        ' Both methodCompact and a null array give an empty array, never Nothing.
        Return If(verbosity = LogVerbosity.methodCompact OrElse arguments Is Nothing, New String() {}, arguments)
    End Function
    Private Function IsLoggerEnabled() As Boolean
        ' All three must hold; si.Enabled is read on every call, so toggling the SmartInspect
        ' instance takes effect at once for every logger sharing it.
        Return _EnableLogger AndAlso si IsNot Nothing AndAlso si.Enabled
    End Function
    Private Function ToSecureLogString(logStrRaw As String) As String
        ' Masks the value of each password field: "password=abc", "pwd: abc" and
        ' "<password>abc</password>" keep the field name, the value becomes "*****".
        If logStrRaw Is Nothing Then Return Nothing
        Dim secure = logStrRaw
        For Each field In passwordFields
            ' Example: "user=bob;pwd=abc" becomes "user=bob;pwd=*****"; the value stops at a
            ' quote, whitespace, comma, semicolon, ampersand, "<" or ")", and a quoted key such as
            ' "password": "x" is matched too.
            secure = Text.RegularExpressions.Regex.Replace(secure, "(\b" & field & "\b[""']?\s*[=:]\s*[""']?)[^""'\s,;&<)]+", "$1*****", Text.RegularExpressions.RegexOptions.IgnoreCase)
            ' The tag may carry a namespace prefix and attributes, as in <ns:pwd type="s">; its
            ' text up to the next "<" is replaced.
            secure = Text.RegularExpressions.Regex.Replace(secure, "(<(\w+:)?" & field & "\b[^>]*>)[^<]*(</)", "$1*****$3", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Next
        Return secure
    End Function
End Class
End Namespace
