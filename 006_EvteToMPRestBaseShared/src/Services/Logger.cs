/*
 * Writes trace messages to both the Windows event log and the console through one TraceSource,
 * tagging each with the process id, the instance id and a correlation id. The constructors chain
 * down to the five-argument one, supplying a default level of 2 and fresh Guids where none are
 * given. That constructor registers the event source if needed, wires the listeners and then
 * applies the level. The TraceEvent overloads without a correlation id forward the CorrelationId
 * property, and the prefixed text is cut to 30000 characters before reaching the TraceSource.
 */
using System;
using System.Diagnostics;

namespace EvteTo.MP.RestBase.Shared.Services
{
    public class Logger : ILogger
    {
        private readonly TraceSource _traceSource;
        /// <summary>
        /// Captured once at construction and reused in every message prefix.
        /// </summary>
        readonly int _pid;
        public String EventLogSource { get; private set; }
        public String EventLogName { get; private set; }
        public int TraceLevel { get; private set; }
        public Guid CorrelationId {get; set;}
        public Guid InstanceId { get; set; }

        /// <summary>
        /// Level 2 maps to SourceLevels.Error in SetTraceLevel.
        /// </summary>
        public Logger(string source, string logName)
            : this(source, logName, 2)
        {
        }

        public Logger(string source, string logName, int debugLevel)
            : this(source, logName, debugLevel, Guid.NewGuid())
        {
        }

        public Logger(string source, string logName, int debugLevel, Guid instanceId) : 
            this(source,logName,debugLevel,instanceId, Guid.NewGuid())
        {
        }

        public Logger(string source, string logName, int debugLevel, Guid instanceId, Guid correlationId)
        {
            this.InstanceId = instanceId;
            this.CorrelationId = correlationId;
            _pid = Process.GetCurrentProcess().Id;
            // Registers the source under logName only when it is not already registered, so an
            // existing source stays bound to its current log.
            if (!EventLog.SourceExists(source))
                EventLog.CreateEventSource(source, logName);

            EventLogSource = source;
            EventLogName = logName;
            this._traceSource = new TraceSource(EventLogSource);
            // Drops the default listener so output goes only to the event log and console
            // listeners added next.
            _traceSource.Listeners.Remove("Default");
            _traceSource.Listeners.Add(new EventLogTraceListener(source));
            _traceSource.Listeners.Add(new ConsoleTraceListener());

            this.SetTraceLevel(debugLevel);

        }

        public void TraceEvent(TraceEventType type, int code, string message)
        {
            this.TraceEvent(type, code, message, this.CorrelationId);
        }

        public void TraceEvent(TraceEventType type, int code, string message, Guid correlationId)
        {
            message = String.Format("[Pid:{0}][Instance:{1}][Correlation:{2}]{3}", 
                this._pid, this.InstanceId, correlationId, message);
            // Math.Min leaves shorter messages untouched, while a 40000-character prefixed message
            // keeps only its first 30000 characters.
            message = message.Substring(0, Math.Min(30000, message.Length));
            this._traceSource.TraceEvent(type, code, message);
        }

        public void TraceEvent(TraceEventType type, int code, String format, params Object[] args)
        {
            this.TraceEvent(type, code, format, this.CorrelationId, args);
        }

        public void TraceEvent(TraceEventType type, int code, String format, Guid correlationId, params Object[] args)
        {
            format = String.Format("[Pid:{0}][Instance:{1}][Correlation:{2}]{3}", 
                this._pid, this.InstanceId, correlationId, format);
            // The cap applies to the format string before args are substituted, so the expanded
            // text can still exceed 30000 characters.
            format = format.Substring(0, Math.Min(30000, format.Length));
            this._traceSource.TraceEvent(type, code, format, args);
        }
        
        /// <summary>
        ///     Set the active trace level
        /// </summary>
        /// <param name="level">
        ///     Specify an integer trace level 
        ///     0 = Off
        ///     1 = Critical
        ///     2 = Error
        ///     3 = Warning
        ///     4 = Information
        ///     5 = Verbose
        ///     6 = All
        ///     9999 = All
        ///     Any other value = Warning
        /// </param>
        public void SetTraceLevel(int level)
        {
            SourceLevels newLevel;
            // Values without a case fall to default; for example, 7 becomes Warning.
            switch (level)
            {
                case 0:
                    newLevel = SourceLevels.Off;
                    break;
                case 1:
                    newLevel = SourceLevels.Critical;
                    break;
                case 2:
                    newLevel = SourceLevels.Error;
                    break;
                case 3:
                    newLevel = SourceLevels.Warning;
                    break;
                case 4:
                    newLevel = SourceLevels.Information;
                    break;
                case 5:
                    newLevel = SourceLevels.Verbose;
                    break;
                case 6:
                    newLevel = SourceLevels.All;
                    break;
                case 9999:
                    newLevel = SourceLevels.All;
                    break;
                default:
                    newLevel = SourceLevels.Warning;
                    break;

            }
            this._traceSource.Switch.Level = newLevel;
            // Stores the raw integer rather than the mapped level, so after SetTraceLevel(7) this
            // reads 7 while the switch is at Warning.
            TraceLevel = level;
        }
    }
}
