using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;

namespace JalteVel.IMP.EvteTo.Module.Classes.PerformanceCounters
{
    public static class PerformanceCounterHelper
    {
        /// <summary>
        /// Creates category if not exist
        /// </summary>
        /// <param name="categoryName">Category name</param>
        /// <param name="categoryDescription">Category description</param>
        /// <param name="counterCreationData">CounterCreationData object that will be included into the category</param>
        /// <returns></returns>
        public static bool CreateIfNotExistCategory(string categoryName, string categoryDescription, CounterCreationData counterCreationData)
        {
            List<CounterCreationData> counters = new List<CounterCreationData>();
            counters.Add(counterCreationData);
            return CreateIfNotExistCategory(categoryName, categoryDescription, counters);
        }

        /// <summary>
        /// Creates category if not exist
        /// </summary>
        /// <param name="categoryName">Category name</param>
        /// <param name="categoryDescription">Category description</param>
        /// <param name="counterCreationDataList">List of counters that will be included into the category</param>
        /// <returns></returns>
        public static bool CreateIfNotExistCategory(string categoryName, string categoryDescription, List<CounterCreationData> counterCreationDataList)
        {
            CounterCreationDataCollection counters = null;
            // An existing category is left as is, even if its counters differ from the list passed
            // in; to change the counter set, delete the category first.
            if (!PerformanceCounterCategory.Exists(categoryName))
            {
                counters = new CounterCreationDataCollection();
                foreach (var counterCreationData in counterCreationDataList)
                {
                    // Skips duplicates so Create is not given the same CounterCreationData object
                    // twice; the check matches by reference only.
                    if (!counters.Contains(counterCreationData))
                        counters.Add(counterCreationData);
                }
                // MultiInstance is required because counters are always opened with an instance
                // name.
                PerformanceCounterCategory.Create(categoryName, categoryDescription, PerformanceCounterCategoryType.MultiInstance, counters);
                return true;
            }
            else
            {
                // False means the category already existed, not that creation failed; failures
                // surface as exceptions from Create.
                return false;
            }
        }

        /// <summary>
        /// Returns CounterCreationData object
        /// </summary>
        /// <param name="counterName">Counter name</param>
        /// <param name="counterType">Counter type</param>
        /// <returns>CounterCreationData object</returns>
        public static CounterCreationData GetCounterCreationData(string counterName, PerformanceCounterType counterType)
        {
            CounterCreationData counterCreationData = new CounterCreationData();
            counterCreationData.CounterType = counterType;
            counterCreationData.CounterName = counterName;

            return counterCreationData;
        }

        /// <summary>
        /// Returns PerformanceCounter instance assigned to specified counter og category
        /// </summary>
        /// <param name="categoryName">Category name</param>
        /// <param name="counterName">Counter name</param>
        /// <param name="instanceName">Instance name</param>
        /// <returns>PerformanceCounter object</returns>
        public static PerformanceCounter GetPerformanceCounter(string categoryName, string counterName, string instanceName)
        {
            PerformanceCounter counter = new PerformanceCounter(categoryName, counterName, instanceName);
            // Must be writable, otherwise setting RawValue or calling RemoveInstance throws.
            counter.ReadOnly = false;
            return counter;
        }

        /// <summary>
        /// Will delete category if it exist. 
        /// </summary>
        /// <param name="categoryName">Category name to delete</param>
        /// <returns>Returns true if the category existed and was deleted</returns>
        public static bool DeleteCategory(string categoryName)
        {
            bool result = false;
            // Checking existence first makes deleting a missing category return false instead of
            // throwing.
            if (PerformanceCounterCategory.Exists(categoryName))
            {
                PerformanceCounterCategory.Delete(categoryName);
                result = true;
            }
            return result;
        }

    }
}
