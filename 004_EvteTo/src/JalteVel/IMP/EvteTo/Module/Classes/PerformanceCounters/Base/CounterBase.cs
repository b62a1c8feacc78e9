/*
 * Keeps a counter's name and type and builds its CounterCreationData lazily on first use.
 */
using System.Diagnostics;

namespace JalteVel.IMP.EvteTo.Module.Classes.PerformanceCounters.Base
{
    public  class CounterBase
    {
        private PerformanceCounterType counterType;
        private CounterCreationData    counter = null;
        private string                 counterName = string.Empty;

        /// <summary>
        /// The type defaults to NumberOfItems32.
        /// </summary>
        public CounterBase(string CounterName, PerformanceCounterType CounterType = PerformanceCounterType.NumberOfItems32)
        {
            counterName = CounterName;
            counterType = CounterType;
        }

        public CounterCreationData Counter 
        { 
            get
            {
                // Built only once; later reads return the same object, so the name and type stay
                // as set in the constructor.
                if (counter == null)
                    counter = PerformanceCounterHelper.GetCounterCreationData(counterName, counterType);
                return counter;
            }
        }

    }
}
