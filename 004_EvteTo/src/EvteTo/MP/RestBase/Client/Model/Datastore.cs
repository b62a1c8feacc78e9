using System;
using System.Collections.Generic;
using System.Linq;

namespace EvteTo.MP.RestBase.Client.Model
{
    /// <summary>
    /// Represents a datastore
    /// </summary>
    public class Datastore:EvteToBaseObject
    {
        /// <summary>
        /// The caluclated capacity
        /// </summary>
        private double? _calculatedCapacity = null;

        /// <summary>
        /// The caluclated total space
        /// </summary>
        private double? _calculatedTotalSpace = null;

        /// <summary>
        /// The caluclated free space
        /// </summary>
        private double? _calculatedFreeSpace = null;

        /// <summary>
        /// The percent used space
        /// </summary>
        private double? _percentUsedSpace = null;
        
        /// <summary>
        /// The percent free space
        /// </summary>
        private double? _percentFreeSpace = null;

        /// <summary>
        /// The used space
        /// </summary>
        private double? _usedSpace = null;
                
        public Datastore(VimApi_51.ObjectContent obj) : base(obj)
        {
            // DataSummary is null when the "summary" property was not retrieved; every derived
            // size below then returns double.MinValue.
            DataSummary = _objectContent.propSet.FirstOrDefault(x => x.name == "summary")?.val as VimApi_51.DatastoreSummary;
            // The array is null, not empty, when the "host" property is absent.
            DatastoreHostMounts = _objectContent.propSet.FirstOrDefault(x => x.name == "host")?.val as VimApi_51.DatastoreHostMount[];
        }

        /// <summary>
        /// Gets the Datastore host mounts.
        /// </summary>
        /// <value>
        /// The Datastore host mounts.
        /// </value>
        public IEnumerable<VimApi_51.DatastoreHostMount> DatastoreHostMounts { get; }

        /// <summary>
        /// Gets the data summary.
        /// </summary>
        /// <value>
        /// The data summary.
        /// </value>
        public VimApi_51.DatastoreSummary DataSummary { get; }

        /// <summary>
        /// Gets the caluclated capacity.
        /// </summary>
        /// <value>
        /// The caluclated capacity.
        /// </value>
        public double CalculatedCapacity =>
            _calculatedCapacity ?? (_calculatedCapacity = GetCalculatedCapacity()).Value;

        /// <summary>
        /// Gets the percentage of space that is available/free.
        /// </summary>
        /// <value>
        /// The percent free space.
        /// </value>
        public double PercentFreeSpace =>
            _percentFreeSpace ?? (_percentFreeSpace = GetPercentFreeSpace()).Value;

        /// <summary>
        /// Gets the percentage of space that is in use.
        /// </summary>
        /// <value>
        /// The percent used space.
        /// </value>
        public double PercentUsedSpace =>
            _percentUsedSpace ?? (_percentUsedSpace = GetPercentUsedSpace()).Value;

        /// <summary>
        /// Gets the caluclated total space.
        /// </summary>
        /// <value>
        /// The caluclated total space.
        /// </value>
        public double CalculatedTotalSpace =>
            _calculatedTotalSpace ??
            (_calculatedTotalSpace = GetCalculatedTotalSpace()).Value;

        /// <summary>
        /// Gets the caluclated free space.
        /// </summary>
        /// <value>
        /// The caluclated free space.
        /// </value>
        public double CalculatedFreeSpace =>
            _calculatedFreeSpace ??
            (_calculatedFreeSpace = GetCalculatedFreeSpace()).Value;

        /// <summary>
        /// Gets the used space.
        /// </summary>
        /// <value>
        /// The used space.
        /// </value>
        public double UsedSpace =>
            _usedSpace ?? 
            (_usedSpace = GetUsedSpace()).Value;

        /// <summary>
        /// Get total space available to the datastore in gigabytes
        /// </summary>
        /// <returns></returns>
        private double GetCalculatedTotalSpace()
        {
            // double.MinValue serves as the "no summary" result; because it is a real value, the
            // caching property stores it and never recomputes.
            var result = double.MinValue;
            if (DataSummary == null)
                return result;
            var capacity = Convert.ToDouble(DataSummary.capacity);
            // Bytes are divided by 1024 three times to give gigabytes, rounded to two places; for
            // example, 536870912000 bytes gives 500.00.
            result = Math.Round((capacity / 1024 / 1024 / 1024), 2);
            return result;
        }

        /// <summary>
        /// Gets the free space in the Datastore in gigabytes
        /// </summary>
        /// <returns></returns>
        private double GetCalculatedFreeSpace()
        {
            var result = double.MinValue;
            if (DataSummary == null)
                return result;
            var freeSpace = Convert.ToDouble(DataSummary.freeSpace);
            result = Math.Round((freeSpace / 1024 / 1024 / 1024), 2);
            return result;
        }

        /// <summary>
        /// Gets the amount of the used-space in the Datastore in gigabytes
        /// </summary>
        /// <returns></returns>
        private double GetUsedSpace()
        {
            var result = double.MinValue;
            if (DataSummary == null)
                return result;
            // Used space is capacity minus free space in bytes, converted to gigabytes only after
            // the subtraction, so the result is rounded once.
            var freeSpace = Convert.ToDouble(DataSummary.freeSpace);
            var capacity = Convert.ToDouble(DataSummary.capacity);
            var usedSpace = (capacity - freeSpace) / 1024 / 1024 / 1024;
            result = Math.Round(usedSpace, 2);
            return result;
        }

        /// <summary>
        /// Gets the calculated capacity in gigabytes.
        /// </summary>
        /// <returns></returns>
        private double GetCalculatedCapacity()
        {
            var result = double.MinValue;
            if (DataSummary == null)
                return result;
            // This gives the same value as GetCalculatedTotalSpace, and the two are computed and
            // cached separately.
            result = Math.Round((Convert.ToDouble(DataSummary.capacity) / 1024 / 1024 / 1024), 2);
            return result;
        }


        /// <summary>
        /// Gets the percent free space.
        /// </summary>
        /// <returns></returns>
        private double GetPercentFreeSpace()
        {
            var result = double.MinValue;
            if (DataSummary == null)
                return result;
            var freeSpace = Convert.ToDouble(DataSummary.freeSpace);
            var capacity = Convert.ToDouble(DataSummary.capacity);
            // With a zero capacity this divides by zero and gives NaN or infinity, not an
            // exception. For example, 100 GB free of 400 GB gives 25.
            var percentFree = freeSpace / capacity * 100;

            result = Math.Round(percentFree, 2);
            return result;
        }

        /// <summary>
        /// Gets the percent used space.
        /// </summary>
        /// <returns></returns>
        private double GetPercentUsedSpace()
        {
            var result = double.MinValue;
            if (DataSummary == null)
                return result;
            var freeSpace = Convert.ToDouble(DataSummary.freeSpace);
            var capacity = Convert.ToDouble(DataSummary.capacity);
            // For example, 300 GB used of 400 GB gives 75; PercentFreeSpace plus PercentUsedSpace
            // is 100 up to rounding.
            var percentUsed = (capacity - freeSpace) / capacity * 100;
            result = Math.Round(percentUsed, 2);
            return result;
        }
    }
    
}
