' Stand-in for the enums of the Gurock.SmartInspect logging library (outside library, not
' available here). Values are this stand-in's own; they only have to agree between the writer
' (Packets.vb) and the reader in 001_SysaviaCommon/src/Logging/SmartInspectLogFile.vb, whose
' range checks (Debug..Fatal, Separator..Warning) they respect.
Namespace Gurock.SmartInspect

    ''' <summary>Packet kinds; the value is the Int16 type code in front of each packet.</summary>
    Public Enum PacketType
        ControlCommand = 50
        LogEntry = 100
        ProcessFlow = 200
        Watch = 300
    End Enum

    Public Enum LogEntryType
        Separator = 0
        EnterMethod = 1
        LeaveMethod = 2
        Message = 3
        Warning = 4
        Debug = 5
        Verbose = 6
        [Error] = 7
        Fatal = 8
        Comment = 9
        Checkpoint = 10
        Assert = 11
        Source = 12
        Text = 13
        [Object] = 14
    End Enum

    Public Enum ViewerId
        None = 0
        Title = 1
        Data = 2
        List = 3
        ValueList = 4
        Inspector = 5
        Table = 6
        Web = 7
        Binary = 8
        HtmlSource = 9
    End Enum

    Public Enum ControlCommandType
        ClearLog = 0
        ClearWatches = 1
        ClearAutoViews = 2
        ClearAll = 3
        ClearProcessFlow = 4
    End Enum

    Public Enum ProcessFlowType
        EnterMethod = 0
        LeaveMethod = 1
        EnterThread = 2
        LeaveThread = 3
        EnterProcess = 4
        LeaveProcess = 5
    End Enum

    Public Enum WatchType
        [String] = 0
        [Integer] = 1
        Float = 2
        [Boolean] = 3
        Timestamp = 4
        [Object] = 5
    End Enum

End Namespace
