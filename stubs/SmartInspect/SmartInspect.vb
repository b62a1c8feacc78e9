' Stand-in for the SmartInspect and Session classes of the Gurock.SmartInspect logging library
' (outside library, not available here). A SmartInspect instance writes every packet its sessions
' send to one log file (FileName), appending; a new file starts with a LogEntry whose title begins
' with "SmartInspect", which 001's SmartInspectLogFile checks before reading the file.
Namespace Gurock.SmartInspect

    Public Class SmartInspect

        Private Shared ReadOnly fileLock As New Object

        Public Property AppName As String
        Public Property HostName As String = Environment.MachineName
        Public Property Enabled As Boolean
        ''' <summary>Log file the packets go to; nothing is written while it is empty.</summary>
        Public Property FileName As String = ""

        Public Sub New(appName As String)
            Me.AppName = appName
        End Sub

        Public Function AddSession(sessionName As String) As Session
            Return New Session(Me, sessionName)
        End Function

        ''' <summary>
        ''' This stub writes each packet straight to the file named by FileName, under one lock
        ''' shared by all instances. SmartInspect itself sends packets through the protocols named
        ''' in its Connections string.
        ''' </summary>
        Public Sub SendPacket(packet As Packet)
            If Not Enabled OrElse String.IsNullOrEmpty(FileName) Then Return
            SyncLock fileLock
                Dim folder = Path.GetDirectoryName(Path.GetFullPath(FileName))
                Directory.CreateDirectory(folder)
                Using fs As New FileStream(FileName, FileMode.Append, FileAccess.Write, FileShare.ReadWrite Or FileShare.Delete)
                    If fs.Length = 0 Then
                        Dim header As New LogEntry With {.LogEntryType = LogEntryType.Comment, .ViewerId = ViewerId.Title,
                            .AppName = AppName, .SessionName = "", .Title = "SmartInspect log file of " & AppName, .Color = Color.Empty}
                        header.WriteTo(fs)
                    End If
                    packet.WriteTo(fs)
                End Using
            End SyncLock
        End Sub
    End Class

    Public Class Session
        Public ReadOnly Property Parent As SmartInspect
        Public Property Name As String
        Public Property Color As Color = Color.Empty
        Public Property Active As Boolean = True

        Public Sub New(parent As SmartInspect, name As String)
            Me.Parent = parent
            Me.Name = name
        End Sub

        Public Sub LogMessage(title As String)
            SendLogEntry(LogEntryType.Message, ViewerId.Title, title)
        End Sub
        Public Sub LogDebug(title As String)
            SendLogEntry(LogEntryType.Debug, ViewerId.Title, title)
        End Sub
        Public Sub LogWarning(title As String)
            SendLogEntry(LogEntryType.Warning, ViewerId.Title, title)
        End Sub
        Public Sub LogError(title As String)
            SendLogEntry(LogEntryType.Error, ViewerId.Title, title)
        End Sub
        Public Sub LogFatal(title As String)
            SendLogEntry(LogEntryType.Fatal, ViewerId.Title, title)
        End Sub
        Public Sub LogSeparator()
            SendLogEntry(LogEntryType.Separator, ViewerId.None, "")
        End Sub
        Public Sub LogAssert(condition As Boolean, title As String)
            If Not condition Then SendLogEntry(LogEntryType.Assert, ViewerId.Title, title)
        End Sub
        Public Sub LogException(ex As Exception, Optional title As String = Nothing)
            SendLogEntry(LogEntryType.Error, ViewerId.Data, If(title, ex.GetType.Name & ": " & ex.Message), ex.ToString)
        End Sub
        Public Sub LogCustomText(title As String, text As String, entryType As LogEntryType, viewer As ViewerId)
            SendLogEntry(entryType, viewer, title, text)
        End Sub
        Public Sub LogText(title As String, text As String)
            SendLogEntry(LogEntryType.Text, ViewerId.Data, title, text)
        End Sub
        Public Sub LogSource(title As String, source As String)
            SendLogEntry(LogEntryType.Source, ViewerId.HtmlSource, title, source)
        End Sub
        Public Sub LogObject(title As String, instance As Object)
            SendLogEntry(LogEntryType.Object, ViewerId.Inspector, title, If(instance Is Nothing, "<Nothing>", instance.ToString))
        End Sub

        Public Sub EnterMethod(methodName As String)
            SendLogEntry(LogEntryType.EnterMethod, ViewerId.Title, methodName)
            SendProcessFlow(ProcessFlowType.EnterMethod, methodName)
        End Sub
        Public Sub LeaveMethod(methodName As String)
            SendLogEntry(LogEntryType.LeaveMethod, ViewerId.Title, methodName)
            SendProcessFlow(ProcessFlowType.LeaveMethod, methodName)
        End Sub
        Public Sub EnterThread(threadName As String)
            SendProcessFlow(ProcessFlowType.EnterThread, threadName)
        End Sub
        Public Sub LeaveThread(threadName As String)
            SendProcessFlow(ProcessFlowType.LeaveThread, threadName)
        End Sub

        Public Sub Watch(name As String, value As String)
            If Active Then Parent.SendPacket(New Watch With {.Name = name, .WatchType = WatchType.String, .Value = value})
        End Sub

        Private Sub SendProcessFlow(type As ProcessFlowType, title As String)
            If Active Then Parent.SendPacket(New ProcessFlow With {.ProcessFlowType = type, .Title = title, .HostName = Parent.HostName})
        End Sub

        Private Sub SendLogEntry(type As LogEntryType, viewer As ViewerId, title As String, Optional data As String = Nothing)
            If Not Active Then Return
            Parent.SendPacket(New LogEntry With {.LogEntryType = type, .ViewerId = viewer, .AppName = Parent.AppName,
                .SessionName = Name, .Title = title, .Color = Color,
                .Data = If(data Is Nothing, Nothing, Text.Encoding.UTF8.GetBytes(data))})
        End Sub
    End Class

End Namespace
