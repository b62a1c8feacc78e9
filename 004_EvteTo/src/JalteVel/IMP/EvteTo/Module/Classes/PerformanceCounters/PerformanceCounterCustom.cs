using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Diagnostics.PerformanceData;
using System.Linq;

namespace JalteVel.IMP.EvteTo.Module.Classes.PerformanceCounters
{
    /// <summary>
    /// Base class for custom performance counter categories and base class for all counters
    /// </summary>
    public abstract class PerformanceCounterCustom
    {
        /// <summary>
        /// Category name
        /// </summary>
        public string CategoryName
        {
            get
            {
                return this.categoryName;
            }
            set
            {
                this.categoryName = value;
            }
        }

        /// <summary>
        /// Category description
        /// </summary>
        public string CategoryDescription
        {
            get
            {
                return this.categoryDescription;
            }
            set
            {
                this.categoryDescription= value;
            }
        }

        /// <summary>
        /// Instance counters list
        /// </summary>
        protected List<PerformanceCounter> InstanceCounter
        { 
            get
            {
                return this.instanceCounters;
            }
        }

        protected string categoryName = string.Empty; 
        protected string categoryDescription = string.Empty;
        protected bool   isCreated = false;
        protected bool   perfCounterEnabled = false;
        protected List<PerformanceCounter> instanceCounters = null;

        /// <summary>
        /// Create class for custom category
        /// </summary>
        /// <param name="CategoryName">Catergory name</param>
        /// <param name="CategoryDescription">Category description</param>
        public PerformanceCounterCustom(string CategoryName, string CategoryDescription, bool keyEnabled)
        {
            this.categoryName = CategoryName;
            this.categoryDescription = CategoryDescription;
            this.perfCounterEnabled = keyEnabled;
            this.instanceCounters = new List<PerformanceCounter>();
        }

        /// <summary>
        /// Creates category if not exist
        /// </summary>
        /// <param name="counterCreationDataList">The list of counters that will be included into the category</param>
        /// <param name="categoryIsDeleted">Will specify whether the category was deleted in the process. This value is always false, when IsKeyEnable value is true</param>
        /// <returns>Parameter indicator of opration result</returns>
        protected bool CreateIfNotExistCategory(List<CounterCreationData> counterCreationDataList, out bool categoryIsDeleted)
        {
            bool result = false;
            if (this.perfCounterEnabled)
            {
                result = PerformanceCounterHelper.CreateIfNotExistCategory(categoryName, categoryDescription, counterCreationDataList);
                categoryIsDeleted = false;
            }
            else
            {
                result = PerformanceCounterHelper.DeleteCategory(categoryName);
                categoryIsDeleted = true;
            }
            return result;
        }

        /// <summary>
        /// Create instance
        /// </summary>
        /// <param name="instanceName">Instance name</param>
        protected virtual void CreateInstance(string instanceName, CounterCreationData counterCreationData)
        {

            // Disabled counters are never tracked, so later delete and set calls find nothing and
            // are silently ignored.
            if (this.perfCounterEnabled)
            {
                PerformanceCounter perfCount = PerformanceCounterHelper.GetPerformanceCounter(categoryName, counterCreationData.CounterName, instanceName);

                // Each call builds a new PerformanceCounter, so a counter already tracked is found
                // by its names, and the new object is disposed.
                if (!instanceCounters.Any(x => x.CounterName == perfCount.CounterName && x.InstanceName == instanceName))
                {
                    instanceCounters.Add(perfCount);
                }
                else
                {
                    perfCount.Dispose();
                }
            }
        }

        /// <summary>
        /// Delete instance
        /// </summary>
        /// <param name="instanceName">Instance name</param>
        protected virtual void DeleteInstance(string instanceName, CounterCreationData counterCreationData)
        {
            if (this.perfCounterEnabled)
            {
                // Only the first tracked counter matching both counter name and instance name is
                // affected.
                PerformanceCounter perfCount = instanceCounters
                    .Where(x=> x.CounterName == counterCreationData.CounterName && x.InstanceName == instanceName)
                    .FirstOrDefault();
                if (perfCount != null)
                {
                    // RemoveInstance clears the shared instance data; the object leaves
                    // instanceCounters.
                    perfCount.RemoveInstance();
                    instanceCounters.Remove(perfCount);
                }
            }
        }

        /// <summary>
        /// Set up value for instance
        /// </summary>
        /// <param name="instanceName">Instance name</param>
        /// <param name="value">The value</param>
        protected virtual void SetValueInstance(string instanceName, CounterCreationData counterCreationData, long value)
        {
            if (this.perfCounterEnabled)
            {
                // If the instance was never created through CreateInstance, the value is dropped
                // without error.
                PerformanceCounter perfCount = instanceCounters
                    .Where(x => x.CounterName == counterCreationData.CounterName && x.InstanceName == instanceName)
                    .FirstOrDefault();
                if (perfCount != null)
                {
                    perfCount.RawValue = value;
                }
            }

        }

    }
}
