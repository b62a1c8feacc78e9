' Reads binary SmartInspect log files and reports their error entries as text and HTML.
' ReadPackets loads the whole file and checks it through IsValidLogFile. It then walks the 6-byte
' packet headers, handing each body to ReadPacket, which picks a per-type parser by type code.
' ReadToErrorsList keeps only error log entries and formats them with PacketToString.
' GetHTMLErrorsList builds an HTML list and links from those texts. Failures are reported through
' a ByRef err string rather than thrown, and callers check it. SmartInspectPacketReader provides
' the shared primitive readers: strings, colours, timestamps and data blocks.
Imports System.Diagnostics.CodeAnalysis
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports Gurock.SmartInspect
Imports System.Web

Namespace Logging
    ''' <summary>
    ''' LOGGING
    ''' </summary>
    Public Class SmartInspectLogFile

        ''' <summary>
        ''' Builds an HTML table of the error log entries in one SmartInspect file. A missing file,
        ''' a failed read, an empty error list or an exception each set err and end the function
        ''' early. Total_errorcount is handed on to the table builder.
        ''' </summary>
        Public Shared Function GetHTMLErrorsList(ByVal path As String, logger As AdvancedLogger, ByRef Total_errorcount As Integer, ByRef err As String) As String
            Dim Len As Integer
            Dim Temp_dir As String

            GetHTMLErrorsList = ""

            ' GetTempPath ends in a separator, so this names a SmartInspect folder inside the temp
            ' directory. CreateDirectory does nothing if the folder already exists.
            Temp_dir = System.IO.Path.GetTempPath() & "SmartInspect"


            Directory.CreateDirectory(Temp_dir)

            If Not logger.sg_IO.File_Exists(path) Then
                err = "File-not found: '" & path & "'"
                Exit Function
            End If

            ' err is cleared here because ReadToErrorsList treats any non-empty err as a failed
            ' read.
            err = ""
            GetHTMLErrorsList = GetHTMLErrorsList & "<TABLE CLASS=""errors_aggr"">" & vbCrLf
            Try
                Dim L_Packets As List(Of Packet) = Nothing
                ' L_Packets starts as Nothing, so ReadToErrorsList reads and parses the file
                ' itself.
                Dim errorsList = ReadToErrorsList(path, err, logger, L_Packets:=L_Packets)
                ' Nothing means the read set err, which is left for the caller.
                If errorsList Is Nothing Then Exit Function


                Len = errorsList.Count

                ' A valid log with no error entries is reported the same way as an empty or
                ' invalid file.
                If Len = 0 Then
                    err = "Empty or Invalid log file"
                    Exit Function
                End If


                Dim errors_title_Coll = New Collection
                Dim errors_link_Coll = New Collection

                Dim HTML_Packets As StringBuilder = logger.sg_HTML.H1_Bad(errorsList.Count & " error(s) found: <BR />")

                For i = 0 To Len - 1
                    Dim errorText As String = errorsList.Item(i)

                    ' For a path ending in app.sil, each link points to app.sil.html in the temp
                    ' SmartInspect folder, with anchors app.sil_error_0, app.sil_error_1 and so
                    ' on. The number is the error's index in errorsList.
                    Dim fileSave_Path = Temp_dir & "\" & System.IO.Path.GetFileName(path) & ".html"

                    Dim error_anchor = System.IO.Path.GetFileName(path) & "_error_" & i
                    HTML_Packets.AppendLine(
                        HTML_Text_error(errorText) & "<BR />")

                    ' Both collections are filled in the same loop, so each error's plain title
                    ' and its link share an index.
                    errors_title_Coll.Add(errorText)
                    errors_link_Coll.Add("<a href='" & fileSave_Path & "#" & error_anchor & "'>" & errorText & "</a>")

                Next

                Dim Total_errortype As Integer 'unused

                ' The finished HTML replaces the opening table tag assigned earlier as the
                ' function's result.
                GetHTMLErrorsList = modStr.HTML_single_column_table(
                    errors_title_Coll, path, logger, Total_errorcount, Total_errortype, errors_link_Coll, HTML_Packets)

            Catch e As Exception
                ' Message, stack trace and source are joined with HTML line breaks so err can be
                ' shown on a page.
                err = e.Message & " <BR />Trace: " & e.StackTrace & " <BR />Source: " & e.Source
            End Try

        End Function

        ''' <summary>
        ''' Returns list of error entries of the log file
        ''' </summary>
        ''' <param name="L_Packets">Already read packets; when Nothing the file is read and the read packets are returned here</param>
        Public Shared Function ReadToErrorsList(ByVal filename_log As String, ByRef err As String, logger As AdvancedLogger,
                                       Optional ByVal ReadAllPackets As Boolean = False, Optional SearchStr As String = "",
                                       Optional ByRef L_Packets As List(Of Gurock.SmartInspect.Packet) = Nothing) As List(Of String)

            ' Passing packets that were already read avoids reading the file again. When they are
            ' read here, they are handed back through the ByRef L_Packets. err must be empty on
            ' entry, because any non-empty value is taken as a failed read.
            If L_Packets Is Nothing Then
                L_Packets = ReadPackets(filename_log, err, logger)
                If Not err = "" Then
                    Return Nothing
                End If
            End If

            ' Only LogEntry packets of type Error are kept, each turned into multi-line text by
            ' PacketToString. Nothing entries that ReadPackets added fail the TypeOf test and drop
            ' out.
            Return (From packet In L_Packets
                    Where TypeOf packet Is LogEntry AndAlso CType(packet, LogEntry).LogEntryType = LogEntryType.Error
                    Select PacketToString(packet, logger)).ToList
        End Function

        ''' <summary>
        ''' Reads file into list of lines
        ''' </summary>
        ''' <returns>returns collection of strings</returns>
        Public Shared Function ReadToStringList(ByVal filename_log As String, logger As AdvancedLogger) As List(Of String)
            Dim List_of_strings = New List(Of String)
            Dim path_readerSource As New StreamReader(filename_log)

            Using path_readerSource
                ' Peek returns -1 at end of stream, so every line is read, including a last line
                ' with no line break.
                Do While path_readerSource.Peek <> -1
                    ' Read the next line of the file.
                    List_of_strings.Add(path_readerSource.ReadLine)
                Loop
            End Using

            Return List_of_strings
        End Function

        ''' <summary>
        ''' Returns list of all SI packets
        ''' </summary>
        Public Shared Function ReadPackets(ByVal filename_log As String, ByRef err As String, logger As AdvancedLogger) As List(Of Gurock.SmartInspect.Packet)
            Dim Packet As Gurock.SmartInspect.Packet
            Dim Packets As New List(Of Gurock.SmartInspect.Packet)
            ' Files larger than this are refused before ReadAllBytes loads the whole file into
            ' memory.
            Const maxFileSize As Integer = 83886080 '80 Mb

            Try
                Dim logFileInfo As New FileInfo(filename_log)
                If logFileInfo.Length > maxFileSize Then
                    err = "File " & filename_log & " is too size (" & logFileInfo.Length & " bytes)"
                    Return Nothing
                End If

                ' The whole file is read at once and parsed from a MemoryStream, so the file is
                ' not held open while packets are parsed.
                Dim fileBytes = File.ReadAllBytes(filename_log)
                Using readStream = New MemoryStream(fileBytes)

                    If Not IsValidLogFile(readStream) Then
                        err = logFileInfo.Name & " invalid SmartInspect log file"
                        Return Nothing
                    End If
                    Dim reader = New BinaryReader(readStream)
                    ' count is the number of unread bytes, recomputed after every packet.
                    Dim count = reader.BaseStream.Length - reader.BaseStream.Position

                    ' PACKET_HEADER is 6 bytes: an Int16 type and an Int32 size. A size larger
                    ' than the bytes left after the header ends reading, so a truncated last
                    ' packet is dropped without an error.
                    While count >= SmartInspectPacketReader.PACKET_HEADER
                        Dim type As Short = reader.ReadInt16()
                        Dim size As Integer = reader.ReadInt32()

                        If size > count - SmartInspectPacketReader.PACKET_HEADER Then
                            Exit While
                        End If

                        ' For known types the parser reads the packet body; the next header is
                        ' then found by size, also where a parser stops early (a log entry of an
                        ' unknown viewer gives Nothing). Unknown types are skipped by size bytes.
                        Dim bodyStart = reader.BaseStream.Position
                        If ReadPacket(reader, type, size, Packet, logger) Then
                            ' Packet can be Nothing here when a log entry had an unknown viewer
                            ' id; it is added anyway.
                            Packets.Add(Packet)
                            reader.BaseStream.Position = bodyStart + size
                        Else
                            reader.BaseStream.Position += size
                        End If
                        count = reader.BaseStream.Length - reader.BaseStream.Position
                    End While
                End Using
            Catch e As Exception
                ' On an exception, err gets the stack trace and source, and the packets read so
                ' far are still returned; ReadToErrorsList discards them because err is set. A
                ' negative data size in ReadData arrives here as an IOException.
                err = e.StackTrace & " source: " & e.Source
            End Try
            Return Packets
        End Function

        Public Shared Function ReadToBytes(ByVal filename As String, logger As AdvancedLogger) As Byte()
            'Returning the AsByteArray in a using statement 
            Using str As New MemoryStream()
                Using stm As System.IO.FileStream = File.OpenRead(filename)
                    ' The file is copied in 4096-byte chunks until Read returns 0 at end of file.
                    ' Each write copies only bytesRead bytes, so the last partial chunk is not
                    ' padded.
                    Dim buffer As Byte() = New Byte(4095) {}
                    Dim bytesRead As Integer = 0
                    Do
                        bytesRead = stm.Read(buffer, 0, buffer.Length)
                        str.Write(buffer, 0, bytesRead)
                    Loop Until bytesRead = 0
                End Using
                Return str.ToArray()
            End Using
        End Function

        ''' <summary>
        ''' A file is accepted only when its first header has one of the four known packet types,
        ''' and the packet parses as a LogEntry whose title starts with "SmartInspect". No logger is
        ''' passed, so this check is not timed. An unknown viewer id gives Nothing, which fails the
        ''' TypeOf test.
        ''' </summary>
        Private Shared Function IsValidLogFile(ByVal stream As Stream) As Boolean
            Dim reader = New BinaryReader(stream)
            Dim type As Short = reader.ReadInt16()
            Dim size As Integer = reader.ReadInt32()

            If Not IsValidPacket(type) Then
                Return False
            End If
            Dim Packet As Packet = Nothing
            If Not ReadPacket(reader, type, size, Packet, Nothing) Then
                Return False
            End If
            If Not TypeOf Packet Is LogEntry OrElse Not CType(Packet, LogEntry).Title.StartsWith("SmartInspect") Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Type codes map 50 to a control command, 100 to a log entry, 200 to a process flow and
        ''' 300 to a watch. Any other code returns False and leaves packet unchanged, so the caller
        ''' skips the body. True means only that the type was known, not that packet is set.
        ''' </summary>
        Private Shared Function ReadPacket(ByVal reader As BinaryReader, ByVal type As Short, ByVal size As Integer, ByRef packet As Gurock.SmartInspect.Packet, logger As AdvancedLogger) As Boolean
            Select Case type

                Case 50
                    ' With a logger, the parse is wrapped in a LogCodeSection context that is
                    ' disposed straight after, which times the parse.
                    If logger IsNot Nothing Then
                        Dim parse_time =
                            logger.LogCodeSection("SmartInspectLogFile.ReadControlCommand")
                        packet = ReadControlCommand(reader)
                        parse_time.Dispose()
                    Else
                        packet = ReadControlCommand(reader)
                    End If
                Case 100
                    If logger IsNot Nothing Then
                        Dim parse_time =
                            logger.LogCodeSection("SmartInspectLogFile.ReadLogEntry")
                        packet = ReadLogEntry(reader)
                        parse_time.Dispose()
                    Else
                        packet = ReadLogEntry(reader)
                    End If
                    If logger IsNot Nothing Then
                        Dim parse_time_end =
                            logger.LogCodeSection("SmartInspectLogFile.ReadLogEntry:end")
                    End If
                Case 200
                    packet = ReadProcessFlow(reader)
                Case 300
                    packet = ReadWatch(reader)
                Case Else

                    Return False
            End Select
            Return True
        End Function

        Private Shared Function IsValidPacket(ByVal type As Short) As Boolean
            ' These are the same four codes as the cases in ReadPacket; the two lists must be kept
            ' in step.
            Return (type = 50 OrElse type = 100 OrElse type = 200 OrElse type = 300)
        End Function

        Private Shared Function ReadControlCommand(ByVal reader As BinaryReader) As Gurock.SmartInspect.Packet
            Dim controlCommand As ControlCommand = New ControlCommand()

            ' Body layout: an Int32 command type, an Int32 data length followed by that many
            ' bytes, three single bytes, and two reserved bytes. The data goes into a throwaway
            ' MemoryStream only to move the reader past it.
            controlCommand.ControlCommandType = CType(reader.ReadInt32(), ControlCommandType)
            SmartInspectPacketReader.ReadData(reader, New MemoryStream(), reader.ReadInt32()) 'data
            reader.ReadByte() 'level trigger
            reader.ReadByte() 'level default
            reader.ReadByte() 'color
            reader.ReadBytes(2) 'reserved

            Return controlCommand
        End Function

        Private Shared Function ReadLogEntry(ByVal reader As BinaryReader) As Gurock.SmartInspect.Packet
            Dim logEntry As LogEntry = New LogEntry()

            ' Read order: an Int32 entry type, an Int32 viewer id, three Int32-length-prefixed
            ' ASCII strings, an Int32-length data block, then an Int32 ARGB colour. ReadPackets
            ' finds the next header by size, not by where this parser stops.
            logEntry.LogEntryType = CType(reader.ReadInt32(), LogEntryType)
            logEntry.ViewerId = CType(reader.ReadInt32(), ViewerId)

            ' For a workaround, see SI-92

            If Not LogEntryReader.IsValidViewer(logEntry.ViewerId) Then
                ' An unknown viewer id gives Nothing; ReadPacket still reports success, and
                ' ReadPackets skips the rest of the body.
                Return Nothing
            End If

            logEntry.AppName = SmartInspectPacketReader.ReadString(reader, reader.ReadInt32())
            logEntry.SessionName = SmartInspectPacketReader.ReadString(reader, reader.ReadInt32())
            logEntry.Title = SmartInspectPacketReader.ReadString(reader, reader.ReadInt32())

            Dim size As Integer = reader.ReadInt32() 'data

            SmartInspectPacketReader.ReadData(reader, New MemoryStream(), size)

            logEntry.Color = SmartInspectPacketReader.ReadColor(reader)

            Return logEntry
        End Function

        Private Shared Function ReadProcessFlow(ByVal reader As BinaryReader) As Gurock.SmartInspect.Packet
            Dim processFlow As ProcessFlow = New ProcessFlow()

            ' Layout: an Int32 flow type, an Int64 timestamp, title and host name as
            ' length-prefixed ASCII strings, then 16 reserved bytes.
            processFlow.ProcessFlowType = CType(reader.ReadInt32(), ProcessFlowType)
            processFlow.Timestamp = SmartInspectPacketReader.ReadTimestamp(reader)
            processFlow.Title = SmartInspectPacketReader.ReadString(reader, reader.ReadInt32())
            processFlow.HostName = SmartInspectPacketReader.ReadString(reader, reader.ReadInt32())
            reader.ReadBytes(16) ' reserved

            Return processFlow
        End Function

        Private Shared Function ReadWatch(ByVal reader As BinaryReader) As Gurock.SmartInspect.Packet
            Dim watch As Watch = New Watch()

            ' Layout: an Int64 timestamp, the name string, one type byte, three reserved bytes,
            ' then the value string.
            watch.Timestamp = SmartInspectPacketReader.ReadTimestamp(reader)
            watch.Name = SmartInspectPacketReader.ReadString(reader, reader.ReadInt32())
            watch.WatchType = CType(reader.ReadByte(), WatchType)
            reader.ReadBytes(3) ' reserved
            watch.Value = SmartInspectPacketReader.ReadString(reader, reader.ReadInt32())

            Return watch
        End Function

        Private Shared Function PacketToString(ByVal packet As Packet, logger As AdvancedLogger) As String
            Dim sb As StringBuilder = New StringBuilder()

            ' Control commands are preceded by two line breaks, and process flow and watch texts
            ' start with one of their own. Any other packet type gives an empty string.
            Select Case packet.PacketType
                Case PacketType.ControlCommand

                    sb.Append(Environment.NewLine)
                    sb.Append(Environment.NewLine)
                    sb.Append(ControlCommandToString(CType(packet, ControlCommand)))

                Case PacketType.LogEntry

                    ' With a logger, the conversion is timed by a LogCodeSection context disposed
                    ' right after it.
                    If logger IsNot Nothing Then
                        Dim parse_LogEntryToString_time =
                            logger.LogCodeSection("LogEntryToString")

                        sb.Append(LogEntryToString(CType(packet, LogEntry)))
                        parse_LogEntryToString_time.Dispose()

                        Dim parse_end = logger.LogCodeSection("LogEntryToString:end")
                    Else
                        sb.Append(LogEntryToString(CType(packet, LogEntry)))
                    End If

                Case PacketType.ProcessFlow
                    sb.Append(ProcessFlowToString(CType(packet, ProcessFlow)))

                Case PacketType.Watch
                    sb.Append(WatchToString(CType(packet, Watch)))

                Case Else
            End Select

            Return sb.ToString()
        End Function

        Private Shared Function ControlCommandToString(ByVal ControlCommand As ControlCommand) As String
            Dim sb As StringBuilder = New StringBuilder()

            sb.Append("Type: ")
            sb.Append(ControlCommand.ControlCommandType)

            Return sb.ToString()
        End Function

        Private Shared Function LogEntryToString(ByVal LogEntry As LogEntry) As String
            Dim sb As StringBuilder = New StringBuilder()

            sb.Append("LogEntryType: ")
            sb.Append(LogEntry.LogEntryType)
            sb.Append(Environment.NewLine)

            sb.Append("ViewerId: ")
            sb.Append(LogEntry.ViewerId)
            sb.Append(Environment.NewLine)

            sb.Append("AppName: ")
            sb.Append(LogEntry.AppName)
            sb.Append(Environment.NewLine)

            sb.Append("SessionName: ")
            sb.Append(LogEntry.SessionName)
            sb.Append(Environment.NewLine)

            sb.Append("ProcessId: ")
            sb.Append(LogEntry.ProcessId)
            sb.Append(Environment.NewLine)

            sb.Append("ThreadId: ")
            sb.Append(LogEntry.ThreadId)
            sb.Append(Environment.NewLine)

            sb.Append("Title: ")
            sb.Append(LogEntry.Title)
            sb.Append(Environment.NewLine)

            sb.Append("Color: ")
            ' ToArgb gives a signed Int32, and Convert.ToString in base 16 writes its
            ' two's-complement hex without leading zeros. Opaque red is -65536 and prints as
            ' "#FFFF0000"; fully transparent black is 0 and prints as "#0".
            sb.Append("#" & Convert.ToString(LogEntry.Color.ToArgb(), 16).ToUpper)
            sb.Append(Environment.NewLine)

            sb.Append("Timestamp: ")
            sb.Append(LogEntry.Timestamp)
            sb.Append(Environment.NewLine)

            Return sb.ToString()
        End Function

        Private Shared Function ProcessFlowToString(ByVal ProcessFlow As ProcessFlow) As String
            Dim sb As StringBuilder = New StringBuilder()

            sb.Append(Environment.NewLine)
            sb.Append("Type: ")
            sb.Append(ProcessFlow.ProcessFlowType)
            sb.Append(Environment.NewLine)

            sb.Append("Timestamp: ")
            sb.Append(ProcessFlow.Timestamp)
            sb.Append(Environment.NewLine)

            sb.Append("Title: ")
            sb.Append(ProcessFlow.Title)
            sb.Append(Environment.NewLine)

            sb.Append("HostName: ")
            sb.Append(ProcessFlow.HostName)

            Return sb.ToString()
        End Function

        Private Shared Function WatchToString(ByVal Watch As Watch) As String
            Dim sb As StringBuilder = New StringBuilder()

            sb.Append(Environment.NewLine)
            sb.Append("Timestamp: ")
            sb.Append(Watch.Timestamp)
            sb.Append(Environment.NewLine)

            sb.Append("Name: ")
            sb.Append(Watch.Name)
            sb.Append(Environment.NewLine)

            sb.Append("Type: ")
            sb.Append(Watch.WatchType)
            sb.Append(Environment.NewLine)

            sb.Append("ValueData: ")
            sb.Append(Watch.Value)

            Return sb.ToString()
        End Function

    End Class


    Public MustInherit Class SmartInspectPacketReader
        ''' <summary>
        ''' Header size: an Int16 packet type (2 bytes) plus an Int32 body size (4 bytes).
        ''' </summary>
        Public Const PACKET_HEADER As Integer = 6

        Public MustOverride Function Read(ByVal reader As BinaryReader) As Packet

        Protected Sub New()

        End Sub

        ''' <summary>
        ''' Throws IOException("Invalid packet"); ReadData calls it for a negative size.
        ''' </summary>
        Public Shared Sub ThrowException()

            Throw New IOException("Invalid packet")

        End Sub

        ''' <summary>
        ''' Decodes size bytes as ASCII, so bytes above 127 become '?'. Near the end of the stream,
        ''' ReadBytes may return fewer bytes, and only those are decoded. A negative size makes
        ''' ReadBytes throw.
        ''' </summary>
        Public Shared Function ReadString(ByVal reader As BinaryReader, ByVal size As Integer) As String
            Dim buffer As Byte() = reader.ReadBytes(size)

            Return New ASCIIEncoding().GetString(buffer, 0, buffer.Length)
        End Function

        ''' <summary>A colour is an Int32 ARGB value.</summary>
        Public Shared Function ReadColor(ByVal reader As BinaryReader) As Color
            Return Color.FromArgb(reader.ReadInt32())
        End Function

        ''' <summary>A timestamp is an Int64 as made by DateTime.ToBinary.</summary>
        Public Shared Function ReadTimestamp(ByVal reader As BinaryReader) As DateTime
            Return DateTime.FromBinary(reader.ReadInt64())
        End Function

        ''' <summary>Copies size bytes of packet data to [to]; a negative size is not a packet.</summary>
        Public Shared Sub ReadData(ByVal from As BinaryReader, ByVal [to] As Stream, ByVal size As Integer)
            If size < 0 Then ThrowException()
            ' The bytes are copied, not parsed; callers pass a new MemoryStream only to move the
            ' reader past the data.
            Dim data = from.ReadBytes(size)
            [to].Write(data, 0, data.Length)
        End Sub

    End Class

    Friend Class ControlCommandReader
        Inherits SmartInspectPacketReader

        Public Shared Function IsValidControlCommand(ByVal type As Integer) As Boolean
            ' Compares the raw Int32 with each of five ControlCommandType values.
            Return (type = Gurock.SmartInspect.ControlCommandType.ClearLog OrElse type = Gurock.SmartInspect.ControlCommandType.ClearWatches OrElse type = Gurock.SmartInspect.ControlCommandType.ClearAutoViews OrElse type = Gurock.SmartInspect.ControlCommandType.ClearAll OrElse type = Gurock.SmartInspect.ControlCommandType.ClearProcessFlow)
        End Function

        Public Overrides Function Read(ByVal reader As BinaryReader) As Packet
            Dim controlCommand As ControlCommand = New Gurock.SmartInspect.ControlCommand()

            ' Same field order as SmartInspectLogFile.ReadControlCommand.
            controlCommand.ControlCommandType = CType(reader.ReadInt32(), Gurock.SmartInspect.ControlCommandType)
            ReadData(reader, New MemoryStream(), reader.ReadInt32()) 'data
            reader.ReadByte() 'level trigger
            reader.ReadByte() 'level default
            reader.ReadByte() 'color
            reader.ReadBytes(2) 'reserved

            Return controlCommand
        End Function
    End Class

    Friend Class LogEntryReader
        Inherits SmartInspectPacketReader
        Public Shared Function IsValidLogEntry(ByVal type As Integer) As Boolean
            ' Accepts a value in the Debug to Fatal range or the Separator to Warning range of
            ' LogEntryType, or one of Comment, Checkpoint, Assert, Debug or Source.
            Return (type >= LogEntryType.Debug AndAlso type <= LogEntryType.Fatal) OrElse type = LogEntryType.Comment OrElse type = LogEntryType.Checkpoint OrElse type = LogEntryType.Assert OrElse (type >= LogEntryType.Separator AndAlso type <= LogEntryType.Warning) OrElse type = LogEntryType.Debug OrElse type = LogEntryType.Source
        End Function

        Public Shared Function IsValidViewer(ByVal id As Integer) As Boolean
            ' An id passes when it equals one of the listed ViewerId values or any value
            ' IsValidLogEntry accepts, so the accepted set is the union of both.
            Return (IsValidLogEntry(id) OrElse id = ViewerId.None OrElse id = ViewerId.Title OrElse id = ViewerId.Data OrElse id = ViewerId.List OrElse id = ViewerId.ValueList OrElse id = ViewerId.Table OrElse id = ViewerId.Inspector OrElse id = ViewerId.Web OrElse id = ViewerId.Binary OrElse id = ViewerId.HtmlSource)
        End Function

        Public Overrides Function Read(ByVal reader As BinaryReader) As Packet
            Dim logEntry As LogEntry = New LogEntry()

            logEntry.LogEntryType = CType(reader.ReadInt32(), LogEntryType)
            logEntry.ViewerId = CType(reader.ReadInt32(), ViewerId)

            ' For a workaround, see SI-92

            If Not IsValidViewer(logEntry.ViewerId) Then
                ' Nothing for an unknown viewer, as in SmartInspectLogFile.ReadLogEntry.
                Return Nothing
            End If

            logEntry.AppName = ReadString(reader, reader.ReadInt32())
            logEntry.SessionName = ReadString(reader, reader.ReadInt32())
            logEntry.Title = ReadString(reader, reader.ReadInt32())

            Dim size As Integer = reader.ReadInt32() 'data

            ReadData(reader, New MemoryStream(), size)

            logEntry.Color = ReadColor(reader)

            Return logEntry
        End Function
    End Class
    Friend Class ProcessFlowReader
        Inherits SmartInspectPacketReader
        Public Shared Function IsValidProcessFlow(ByVal type As Integer) As Boolean
            Return (type = ProcessFlowType.EnterMethod OrElse type = ProcessFlowType.LeaveMethod OrElse type = ProcessFlowType.EnterThread OrElse type = ProcessFlowType.LeaveThread OrElse type = ProcessFlowType.EnterProcess OrElse type = ProcessFlowType.LeaveProcess)
        End Function

        Public Overrides Function Read(ByVal reader As BinaryReader) As Packet
            Dim processFlow As ProcessFlow = New ProcessFlow()

            ' Same layout as SmartInspectLogFile.ReadProcessFlow: flow type, timestamp, two
            ' strings, then 16 reserved bytes.
            processFlow.ProcessFlowType = CType(reader.ReadInt32(), ProcessFlowType)
            processFlow.Timestamp = ReadTimestamp(reader)
            processFlow.Title = ReadString(reader, reader.ReadInt32())
            processFlow.HostName = ReadString(reader, reader.ReadInt32())
            reader.ReadBytes(16) ' reserved

            Return processFlow
        End Function
    End Class

End Namespace
