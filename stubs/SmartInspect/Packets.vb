' Stand-in for the packet classes of the Gurock.SmartInspect logging library (outside library,
' not available here). Each packet writes its body in the layout that
' 001_SysaviaCommon/src/Logging/SmartInspectLogFile.vb reads: strings as Int32 byte length + ASCII
' bytes, timestamps as Int64 DateTime.ToBinary, colours as Int32 ARGB, data as Int32 length + bytes.
Imports System.Text

Namespace Gurock.SmartInspect

    Public MustInherit Class Packet
        Public MustOverride ReadOnly Property PacketType As PacketType
        Public Property Timestamp As DateTime = DateTime.Now

        ''' <summary>Body of the packet, without the 6-byte header (Int16 type, Int32 size).</summary>
        Protected MustOverride Sub WriteBody(w As BinaryWriter)

        ''' <summary>Header followed by body, as one packet of the log file.</summary>
        Public Sub WriteTo(output As Stream)
            Dim body As New MemoryStream()
            Using bw As New BinaryWriter(body, Encoding.ASCII, True)
                WriteBody(bw)
            End Using
            Dim w As New BinaryWriter(output, Encoding.ASCII, True)
            w.Write(CShort(PacketType))
            w.Write(CInt(body.Length))
            w.Write(body.ToArray())
            w.Flush()
        End Sub

        Protected Shared Sub WriteString(w As BinaryWriter, s As String)
            Dim bytes = Encoding.ASCII.GetBytes(If(s, ""))
            w.Write(bytes.Length)
            w.Write(bytes)
        End Sub

        Protected Shared Sub WriteData(w As BinaryWriter, data As Byte())
            data = If(data, New Byte() {})
            w.Write(data.Length)
            w.Write(data)
        End Sub
    End Class

    Public Class LogEntry
        Inherits Packet
        Public Property LogEntryType As LogEntryType
        Public Property ViewerId As ViewerId
        Public Property AppName As String
        Public Property SessionName As String
        Public Property Title As String
        Public Property ProcessId As Integer
        Public Property ThreadId As Integer
        Public Property Color As Color
        Public Property Data As Byte()

        Public Overrides ReadOnly Property PacketType As PacketType
            Get
                Return PacketType.LogEntry
            End Get
        End Property

        ''' <summary>
        ''' In this stub ProcessId and ThreadId are kept but never written, and neither is the
        ''' timestamp. SmartInspect's own log entries carry all three.
        ''' </summary>
        Protected Overrides Sub WriteBody(w As BinaryWriter)
            w.Write(CInt(LogEntryType))
            w.Write(CInt(ViewerId))
            WriteString(w, AppName)
            WriteString(w, SessionName)
            WriteString(w, Title)
            WriteData(w, Data)
            w.Write(Color.ToArgb())
        End Sub
    End Class

    Public Class ControlCommand
        Inherits Packet
        Public Property ControlCommandType As ControlCommandType
        Public Property Data As Byte()

        Public Overrides ReadOnly Property PacketType As PacketType
            Get
                Return PacketType.ControlCommand
            End Get
        End Property

        Protected Overrides Sub WriteBody(w As BinaryWriter)
            w.Write(CInt(ControlCommandType))
            WriteData(w, Data)
            w.Write(CByte(0)) 'level trigger
            w.Write(CByte(0)) 'level default
            w.Write(CByte(0)) 'color
            w.Write(New Byte(1) {}) 'reserved
        End Sub
    End Class

    Public Class ProcessFlow
        Inherits Packet
        Public Property ProcessFlowType As ProcessFlowType
        Public Property Title As String
        Public Property HostName As String

        Public Overrides ReadOnly Property PacketType As PacketType
            Get
                Return PacketType.ProcessFlow
            End Get
        End Property

        Protected Overrides Sub WriteBody(w As BinaryWriter)
            w.Write(CInt(ProcessFlowType))
            w.Write(Timestamp.ToBinary())
            WriteString(w, Title)
            WriteString(w, HostName)
            w.Write(New Byte(15) {}) 'reserved
        End Sub
    End Class

    Public Class Watch
        Inherits Packet
        Public Property Name As String
        Public Property WatchType As WatchType
        Public Property Value As String

        Public Overrides ReadOnly Property PacketType As PacketType
            Get
                Return PacketType.Watch
            End Get
        End Property

        Protected Overrides Sub WriteBody(w As BinaryWriter)
            w.Write(Timestamp.ToBinary())
            WriteString(w, Name)
            w.Write(CByte(WatchType))
            w.Write(New Byte(2) {}) 'reserved
            WriteString(w, Value)
        End Sub
    End Class

End Namespace
