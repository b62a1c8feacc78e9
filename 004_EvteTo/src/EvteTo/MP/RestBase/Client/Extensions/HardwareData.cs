/*
 * Holds one hardware reading: its name, reading type, sensor type and untyped value.
 */
using System;

namespace EvteTo.MP.RestBase.Client.Extensions
{
    public class HardwareData 
    {
        public string Name { get; set; }
        public HardwareTypeReading Type { get; set; }
        public string SensorType { get; set; }
        public object Value { get; set; }

    }
}
