/*
 * Declares the asynchronous calls a client answers: inventory trees of EvteToInstance, alarm
 * states, events, performance metrics and counters, and property data returned as nested
 * dictionaries keyed first by object id and then by property name. Every call returns a Task, so
 * callers either await it or block on Result, as the example programs do.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using VimApi_51;
using EvteTo.MP.RestBase.Client.Model;
using EvteTo.MP.RestBase.Model.Inventory;

namespace EvteTo.MP.RestBase.Client
{
    /// <summary>
    /// The calls of an EvteTo client; the emulated clients answer them from recordings.
    /// </summary>
    public interface IEvteToClient
    {
        Task<IEnumerable<GenericAlarmState>> GetAlarmStatesAsync(string[] properties);

        Task<IEnumerable<GenericAlarmState>> GetTriggeredAlarmStatesAsync(string[] properties);

        Task<IEnumerable<EvteToInstance>> GetCompleteInventoryAsync();

        Task<Dictionary<string, Dictionary<string, object>>> GetDataStoreInfoAsync(string dataObjects);

        Task<IEnumerable<Event>> GetEventsAsync(DateTime start, DateTime end);

        Task<Dictionary<string, Dictionary<string, Dictionary<string, object>>>> GetHardwareDiscoveryAsync(bool smallSet);

        Task<Dictionary<string, Dictionary<string, object>>> GetHardwareMonitoringAsync(bool smallSet);

        Task<EvteToInstance> GetHostInventoryAsync();

        Task<Dictionary<string, PerfCounterInfo>> GetMappedCounters();

        /// <summary>
        /// The example program passes null for datacenterObjectId and XML of DataObject elements
        /// whose Type attributes name the object types, then reads ObjectType and name from each
        /// inner dictionary.
        /// </summary>
        Task<Dictionary<string, Dictionary<string, object>>> GetObjectDiscoveryData(string datacenterObjectId, string dataObjects);

        Task<Dictionary<string, Dictionary<string, object>>> GetObjectMonitoringData(string datacenterObjectId, string dataObjects);

        Task<IEnumerable<PerfEntityMetricBase>> GetPerformanceMetricsAsync(string entityType, string[] counterNames, string format);

        Task<Dictionary<string, object>> TestConnectionAsync();

        Task<Dictionary<string, Dictionary<string, object>>> GetCommitmentAsync();

        Task<Dictionary<string, Dictionary<string, Dictionary<string, object>>>> GetGuestInformationAsync(string objectType, string virtualMachineId = null, string diskPath = null);
    }
}
