/*
 * Makes sure a JalteVel counter category exists, holding an average-duration timer and its base
 * counter, and writes raw values to named counters. The constructor runs the category check, so
 * each new instance checks the machine's categories once.
 */
using System.Diagnostics;

namespace JalteVel.IMP.EvteTo.Module.Classes.Helpers
{
    class PerformanceProfiler 
    {
        public PerformanceProfiler()
        {
            CreatePerformanceCategories();
        }

        public void CreatePerformanceCategories()
        {
            // The category is built only when it is missing; if it already exists, even with other
            // counters, nothing here changes it.
            if (!PerformanceCounterCategory.Exists("JalteVel"))
            {
                CounterCreationDataCollection ccdc = new CounterCreationDataCollection();

                // Add the counter.
                CounterCreationData averageCount =
                   new CounterCreationData()
                   {
                       CounterName = "average time per operation",
                       CounterHelp = "Average duration per operation execution",
                       CounterType = PerformanceCounterType.AverageTimer32
                   };

                ccdc.Add(averageCount);

                // An average timer needs its base counter right after it.
                ccdc.Add(new CounterCreationData()
                {
                    CounterName = "average time per operation base",
                    CounterHelp = "Operations counted for the average duration",
                    CounterType = PerformanceCounterType.AverageBase
                });

                PerformanceCounterCategory.Create("JalteVel", "Jaltevel Performance Profiler Counters", ccdc);
            }
        }

        /// <summary>
        /// Category, counter and instance are looked up by name on each call. Value replaces the
        /// raw value rather than adding to it, so writing 5 and then 3 leaves 3.
        /// </summary>
        public void WritePerformanceCounter(string Category, string Counter, string Instance, long Value)
        {
            // Opened writable. Each call builds a new counter object and disposes it.
            using (PerformanceCounter performanceCounter = new PerformanceCounter(Category, Counter, Instance, false))
                performanceCounter.RawValue = Value;
        }
        
    }
}
