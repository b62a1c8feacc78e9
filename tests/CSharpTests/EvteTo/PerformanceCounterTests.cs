/*
 * Exercises Windows performance counters through a small category class derived for the test and
 * through the profiler, which creates real categories on the machine. A category is created once,
 * takes instance values, and is deleted when built as disabled. TimeInterval is checked against a
 * sleep.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Threading;
using JalteVel.IMP.EvteTo.Module.Classes.Helpers;
using JalteVel.IMP.EvteTo.Module.Classes.PerformanceCounters;
using JalteVel.IMP.EvteTo.Module.Classes.PerformanceCounters.Counters;
using Xunit;

namespace EvteTo.Tests.Client
{
    public class PerformanceCounterTests
    {
        /// <summary>No class of the project derives from the abstract base: a category of one item counter.</summary>
        private class ItemsCategory : PerformanceCounterCustom
        {
            public readonly NumberOfItems Items = new NumberOfItems("items");

            public ItemsCategory(string name, bool enabled) : base(name, "test items", enabled) { }

            /// <summary>
            /// The list holds the same counter twice; creation still succeeds, as the test asserts.
            /// </summary>
            public bool Create(out bool deleted) => CreateIfNotExistCategory(new List<CounterCreationData> { Items.Counter, Items.Counter }, out deleted);

            public void Add(string instance) => CreateInstance(instance, Items.Counter);

            public void Set(string instance, long value) => SetValueInstance(instance, Items.Counter, value);
        }

        [Fact]
        public void Category_gets_instances_and_values_and_a_disabled_one_is_deleted()
        {
            var category = new ItemsCategory("EvteTo Test Items", true);
            Assert.True(category.Create(out bool deleted));
            Assert.False(deleted);
            // A second call finds the category already there and returns false.
            Assert.False(category.Create(out _));
            category.Add("host-1");
            category.Set("host-1", 42);
            // host-2 was never added with Add, yet setting its value raises no error.
            category.Set("host-2", 7);
            Assert.Equal(42, new PerformanceCounter("EvteTo Test Items", "items", "host-1", true).RawValue);

            Assert.True(new ItemsCategory("EvteTo Test Off", true).Create(out _));
            // A disabled category is deleted by Create, which then returns true and reports the
            // deletion.
            Assert.True(new ItemsCategory("EvteTo Test Off", false).Create(out bool gone));
            Assert.True(gone);
            Assert.False(PerformanceCounterCategory.Exists("EvteTo Test Off"));
            // Deleting a category that no longer exists returns false.
            Assert.False(PerformanceCounterHelper.DeleteCategory("EvteTo Test Off"));
        }

        [Fact]
        public void Profiler_writes_its_counter_and_interval_measures_time()
        {
            // Constructing the profiler creates the JalteVel category with the average timer and
            // its base counter.
            var profiler = new PerformanceProfiler();
            Assert.True(PerformanceCounterCategory.Exists("JalteVel"));
            Assert.True(PerformanceCounterCategory.CounterExists("average time per operation base", "JalteVel")); // the average timer's base
            profiler.WritePerformanceCounter("JalteVel", "average time per operation", "discovery", 7);
            Assert.Equal(7, new PerformanceCounter("JalteVel", "average time per operation", "discovery", true).RawValue);

            var interval = new TimeInterval("duration");
            Thread.Sleep(30);
            var first = interval.GetInterval();
            // The 25 ms bound leaves margin under the 30 ms sleep.
            Assert.True(first >= TimeSpan.FromMilliseconds(25));
            interval.ResetStartTime();
            Assert.True(interval.GetInterval() < first);
        }
    }
}
