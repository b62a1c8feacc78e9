/*
 * Declares a logging contract: trace events carrying a numeric code, an adjustable trace level, an
 * event log source, and correlation and instance identifiers.
 */
using System;
using System.Diagnostics;

namespace EvteTo.MP.RestBase.Shared
{
   public interface ILogger
    {
        void TraceEvent(TraceEventType type, int code, string message);

        void TraceEvent(TraceEventType type, int code, string format, params object[] args);

        void SetTraceLevel(int level);

        int TraceLevel { get; }

        string EventLogSource { get; }

        Guid CorrelationId { get; set; }

        Guid InstanceId { get; set; }
    }
}
