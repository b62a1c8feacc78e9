/*
 * A counter definition of type NumberOfItems32 that also measures elapsed UTC time since
 * construction or the last ResetStartTime.
 */
using JalteVel.IMP.EvteTo.Module.Classes.PerformanceCounters.Base;
using System;
using System.Diagnostics;

namespace JalteVel.IMP.EvteTo.Module.Classes.PerformanceCounters.Counters
{
    public class TimeInterval : CounterBase
    {
        private TimeSpan intervalValue;
        private DateTime? startTime = null;

        public TimeInterval(string CounterName) : base(CounterName, PerformanceCounterType.NumberOfItems32) 
        { 
            intervalValue = new TimeSpan();
            startTime = DateTime.UtcNow;
        }

        public void ResetStartTime()
        {
            startTime = DateTime.UtcNow;
        }

        public TimeSpan GetInterval()
        {
            // Measured from the same start each time, so it grows until reset; a start at 10:00:00
            // and a call at 10:00:05 give five seconds.
            intervalValue = DateTime.UtcNow.Subtract(startTime.Value);
            return intervalValue;
        }
        
    }
}
