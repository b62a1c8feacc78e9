Namespace Logging
''' <summary>
''' A class that carries its own AdvancedLogger; ILoggerHostExtension logs through SILogger unless
''' LoggerSuppressed is set.
''' </summary>
Public Interface ILoggerHost
    Property LoggerSuppressed As Boolean
    Property SILogger As AdvancedLogger
End Interface

''' <summary>
''' How much a logged method shows: method logs its arguments, methodCompact only its name.
''' </summary>
Public Enum LogVerbosity
    [Nothing] = 0
    methodCompact = 1
    method = 2
    EveryThing = 3
End Enum

''' <summary>
''' How a LogContext logs: Silent writes nothing (only times), DebugOnly writes debug entries,
''' NewCallStackFrame enters and leaves a method, Threaded enters and leaves a thread.
''' </summary>
<Flags>
Public Enum LogContextOptions
    None = 0
    Silent = 1
    DebugOnly = 2
    NewCallStackFrame = 4
    Threaded = 8
End Enum
End Namespace
