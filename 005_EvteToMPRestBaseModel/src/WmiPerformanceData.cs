/*
 * One timestamped numeric sample, tagged with computer, object, counter and instance names.
 */
using System;

namespace EvteTo.MP.RestBase.Model
{
    public class WmiPerformanceData
    {
        public DateTime Timestamp { get; set; }
        public string Computer { get; set; }
        public string Counter { get; set; }
        public string Object { get; set; }
        public string InstanceName { get; set; }
        public double Value { get; set; }
    }
}
