/*
 * A counter definition fixed to the NumberOfItems32 type, with a settable ItemCount kept beside
 * the creation data that the base builds.
 */
using JalteVel.IMP.EvteTo.Module.Classes.PerformanceCounters.Base;
using System.Diagnostics;

namespace JalteVel.IMP.EvteTo.Module.Classes.PerformanceCounters.Counters
{
    /// <summary>
    /// Number of items class
    /// </summary>
    public class NumberOfItems : CounterBase
    {
        public NumberOfItems(string counterName) : base(counterName, PerformanceCounterType.NumberOfItems32) 
        {
            
        }
        public long ItemCount { get; set; }

    }
}
