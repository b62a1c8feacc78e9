using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading.Tasks;
using VimApi_51;
using EvteTo.MP.RestBase.Client.Helpers;
using EvteTo.MP.RestBase.Client.Model;
using EvteTo.MP.RestBase.Model.Inventory;
using EvteTo.MP.RestBase.Shared;
using EvteTo.MP.RestBase.Client.Extensions;

namespace EvteTo.MP.RestBase.Client
{
    /// <summary>
    /// Class containing functionality to (emulate) parts of the EvteTo SDK.
    /// 
    /// Functions in this class load content from file. This is used for troubleshooting or proof of concept purposes.
    /// </summary>
    public class EmulatedEvteToClient : IEvteToClient
    {
        private readonly EmulatedEvteToSession _session;
        private readonly ILogger _logger;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="logger">EventSourceLogger</param>
        /// <param name="session">The EvteToSession</param>
        public EmulatedEvteToClient(ILogger logger, EmulatedEvteToSession session)
        {
            // Both dependencies are required. The logger's EventLogSource is part of every
            // recorded file name, and the session host picks the folder.
            _logger = logger ?? throw new ArgumentNullException(nameof(logger));
            _session = session ?? throw new ArgumentNullException(nameof(session));

            _logger.TraceEvent(TraceEventType.Verbose, 1000, "Initializing new EvteTo client in emulation mode.");
        }

        /// <summary>
        /// Gets the alarm states.
        /// </summary>
        /// <param name="properties">The properties.</param>
        /// <returns>Task list of <see cref="GenericAlarmState"/>.</returns>
        public async Task<IEnumerable<GenericAlarmState>> GetAlarmStatesAsync(string[] properties)
        {
            // Alarm states, triggered alarm states, events, the connection test, commitment and
            // guest data all read the same "<EventLogSource>.json" in the host folder. The
            // logger's event log source is what keeps these apart, so each caller must use a
            // logger with its own source.
            return await Utilities.LoadFromFile<IEnumerable<GenericAlarmState>>($"{ _logger.EventLogSource }.json", Utilities.HostUrlToFolderName(_session.Host));
        }

        /// <summary>
        /// Gets the triggered alarm states.
        /// </summary>
        /// <param name="properties">The properties.</param>
        /// <returns>Task list of <see cref="GenericAlarmState"/>.</returns>
        public async Task<IEnumerable<GenericAlarmState>> GetTriggeredAlarmStatesAsync(string[] properties)
        {
            // Loads the same file name as GetAlarmStatesAsync, so triggered and all alarm states
            // differ only by the logger's source.
            return await Utilities.LoadFromFile<IEnumerable<GenericAlarmState>>($"{ _logger.EventLogSource }.json", Utilities.HostUrlToFolderName(_session.Host));
        }

        /// <summary>
        /// Gets the complete inventory.
        /// </summary>
        /// <returns>Task list of <see cref="EvteToInstance"/>.</returns>
        public async Task<IEnumerable<EvteToInstance>> GetCompleteInventoryAsync()
        {
            // Loading happens outside the try, so an error reading or parsing the file reaches the
            // caller. Only the conversion below is caught, and in that case an empty array is
            // returned.
            var inventory = await Utilities.LoadFromFile<ObjectContent[]>($"{ _logger.EventLogSource } Complete.json", Utilities.HostUrlToFolderName(_session.Host));
            IEnumerable<EvteToInstance> instances = new EvteToInstance[0];
            try
            {
                instances = await Utilities.ConvertObjectToInventory(inventory, _logger);
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5100, $"Critical exception while trying to process emulated complete inventory. \n\n {ex}");
            }
            return instances;
        }


        /// <summary>
        /// Gets the datastore information based on the discovery XML.
        /// </summary>
        /// <param name="dataObjects">The XML data objects.</param>
        /// <returns>Dictionary(string, Dictionary(string, object))</returns>
        public async Task<Dictionary<string, Dictionary<string, object>>> GetDataStoreInfoAsync(string dataObjects)
        {
            var result = new Dictionary<string, Dictionary<string, object>>();
            // The recording is picked by a checksum of the discovery XML, so the same XML text
            // must be passed as when the file was recorded. Any change to the XML, even
            // whitespace, yields another checksum and another file name.
            var datastores = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>($"{ _logger.EventLogSource } {Utilities.GetChecksum(dataObjects)}.json", Utilities.HostUrlToFolderName(_session.Host));

            try
            {
                // A null result from loading fails at Select inside the try, so it is logged and
                // an empty dictionary is returned.
                result = await Utilities.ConvertToDatastoreInfo(datastores.Select(x => new Datastore(x)));
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5100, $"Critical exception while trying to process emulated datastore info. \n\n {ex}");
            }
            return result;
        }

        /// <summary>
        /// Gets the events.
        /// </summary>
        public async Task<IEnumerable<Event>> GetEventsAsync(DateTime start, DateTime end)
        {
            return await Utilities.LoadFromFile<IEnumerable<Event>>($"{ _logger.EventLogSource }.json", Utilities.HostUrlToFolderName(_session.Host));
        }



        /// <summary>
        /// Gets the hardware discovery.
        /// </summary>
        /// <param name="smallSet">if set to <c>true</c> [small set].</param>
        /// <returns>Dictionary(string, Dictionary(string, object))</returns>
        public async Task<Dictionary<string, Dictionary<string, Dictionary<string, object>>>> GetHardwareDiscoveryAsync(bool smallSet)
        {
            var result = new Dictionary<string, Dictionary<string, Dictionary<string, object>>>();
            // The file name comes from the checksum of "True" or "False", so the small and the
            // full set are kept in two separate recordings.
            var data = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>($"{ _logger.EventLogSource } {Utilities.GetChecksum(smallSet.ToString())}.json", Utilities.HostUrlToFolderName(_session.Host));

            try
            {
                result = await data.ToHardwareDiscoveryPropertyDictionary(smallSet);
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5100, $"Critical exception while trying to process emulated hardware discovery data \n\n {ex}");
            }


            return result;
        }

        /// <summary>
        /// Gets the hardware monitoring.
        /// </summary>
        /// <param name="smallSet">if set to <c>true</c> [small set].</param>
        /// <returns>Dictionary(string, Dictionary(string, object))</returns>
        public async Task<Dictionary<string, Dictionary<string, object>>> GetHardwareMonitoringAsync(bool smallSet)
        {
            var result = new Dictionary<string, Dictionary<string, object>>();
            var data = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>($"{ _logger.EventLogSource } {Utilities.GetChecksum(smallSet.ToString())}.json", Utilities.HostUrlToFolderName(_session.Host));

            try
            {
                result = await data.ToHardwareMonitoringPropertyDictionaryAsync(smallSet);
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5100, $"Critical exception while trying to process emulated hardware monitoring data \n\n {ex}");
            }
            return result;
        }

        /// <summary>
        /// Gets the host inventory.
        /// </summary>
        public async Task<EvteToInstance> GetHostInventoryAsync()
        {
            // Name and ObjectId are set before the file is read. If the conversion fails, the
            // caller still gets the host with its children left unset.
            var result = new EvteToInstance { Name = _session.Host, ObjectId = _session.Host };
            var data = await Utilities.LoadFromFile<ObjectContent[]>($"{ _logger.EventLogSource} Host.json", Utilities.HostUrlToFolderName(_session.Host));

            try
            {
                result.Children = await Utilities.ConvertToHostInventory(data);
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5100, $"Critical exception while trying to process emulated host inventory \n\n {ex}");
            }
            return result;
        }

        /// <summary>
        /// Gets the performance counters.
        /// </summary>
        /// <returns>Task list of <see cref="PerfCounterInfo"/>.</returns>
        public async Task<Dictionary<string, PerfCounterInfo>> GetMappedCounters()
        {
            // The counter map comes only from the file. The session's MappedPerformanceCounters is
            // not read here.
            return await Utilities.LoadFromFile<Dictionary<string, PerfCounterInfo>>($"{ _logger.EventLogSource } PerformanceCounters.json", Utilities.HostUrlToFolderName(_session.Host));
        }

        /// <summary>
        /// Gets the object data for discovery.
        /// </summary>
        /// <param name="datacenterObjectId">The evteto moref of the datacenter that needs to be discovered. This can be empty.</param>
        /// <param name="dataObjects">The data objects.</param>
        /// <returns>Dictionary&lt;string, Dictionary&lt;string, object&gt;&gt;.</returns>
        public async Task<Dictionary<string, Dictionary<string, object>>> GetObjectDiscoveryData(string datacenterObjectId, string dataObjects)
        {
            var result = new Dictionary<string, Dictionary<string, object>>();
            var fileName = $"{ _logger.EventLogSource } {Utilities.GetChecksum(dataObjects)}.json";
            var data = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>(fileName, Utilities.HostUrlToFolderName(_session.Host));

            try
            {
                // Parsing the XML happens inside the try, so malformed XML gives an empty result
                // and a log entry rather than an exception.
                var xmlProperties = XmlPropertyHelper.GetXmlDataObjectsFromXml(dataObjects);

                // Objects without a parent are dropped before the dictionary is built, so they
                // never show up in the discovery output.
                data = await Utilities.FilterParentlessObjects(data, _logger);

                result = await data.ToDiscoveryPropertyDictionaryAsync(xmlProperties.Select(x => x.Type).ToList(), _logger);


                // The vCenter entry is built from the session and not from the file. It is added
                // only when the XML asks for a "Connection" type. Dictionary.Add throws if the
                // data already holds its Url key, and the catch then discards everything collected
                // so far.
                if (xmlProperties.Select(x => x.Type).Contains("Connection"))
                {
                    // "*" is passed where a live client would give a password, so no credential is
                    // needed in emulation.
                    var vCenter = new VCenter(_session.Host, _session.UserName, "*", null) { VCenterMOR = null };

                    result.Add(vCenter.Url, await vCenter.ToDiscoveryPropertyDictionaryAsync());
                }
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5100, $"Critical exception while trying to process emulated object discovery data \n\n {ex}");
            }

            return result;
        }

        /// <summary>
        /// Gets the object data for monitoring.
        /// </summary>
        /// <param name="datacenterObjectId">The evteto moref of the datacenter that needs to be monitored. This can be empty.</param>
        /// <param name="dataObjects">The data objects.</param>
        /// <returns>Dictionary&lt;string, Dictionary&lt;string, object&gt;&gt;.</returns>
        public async Task<Dictionary<string, Dictionary<string, object>>> GetObjectMonitoringData(string datacenterObjectId, string dataObjects)
        {
            var result = new Dictionary<string, Dictionary<string, object>>();
            var fileName = $"{ _logger.EventLogSource } {Utilities.GetChecksum(dataObjects)}.json";
            var data = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>(fileName, Utilities.HostUrlToFolderName(_session.Host));

            try
            {
                var xmlProperties = XmlPropertyHelper.GetXmlDataObjectsFromXml(dataObjects);

                // This uses the same parentless filter as discovery, so monitoring and discovery
                // see the same set of objects.
                data = await Utilities.FilterParentlessObjects(data, _logger);

                result = await data.ToMonitoringPropertyDictionaryAsync(xmlProperties.Select(x => x.Type).ToList(), _logger);
            }
            catch (Exception ex)
            {
                // Monitoring failures log with id 5200, while discovery uses 5100 for the same
                // kind of failure.
                _logger.TraceEvent(TraceEventType.Critical, 5200, $"Critical exception while trying to process emulated object discovery data \n\n {ex}");
            }

            return result;
        }

        /// <summary>
        /// Gets the performance metrics.
        /// </summary>
        /// <param name="entityType">The entity type.</param>
        /// <param name="counterNames">The performance counter names.</param>
        /// <param name="format">The format.</param>
        /// <returns>Task list of <see cref="PerfEntityMetricBase"/>.</returns>
        public async Task<IEnumerable<PerfEntityMetricBase>> GetPerformanceMetricsAsync(string entityType, string[] counterNames, string format)
        {
            // The counter names are joined with ";" in the order given before the checksum is
            // taken, so the same names in another order map to another file. The entity type also
            // becomes part of the name, so each type has its own recording.
            var fileName = $"{ _logger.EventLogSource } {entityType} {Utilities.GetChecksum(string.Join(";", counterNames))}.json";
            return await Utilities.LoadFromFile<IEnumerable<PerfEntityMetricBase>>(fileName, Utilities.HostUrlToFolderName(_session.Host));
        }

        /// <summary>
        /// Gets the stored connection test result.
        /// </summary>
        /// <returns>Dictionary &lt;string, object&gt;.</returns>
        public async Task<Dictionary<string, object>> TestConnectionAsync()
        {
            // A missing or unreadable file is not caught here, so any error reaches the caller of
            // the connection test.
            return await Utilities.LoadFromFile<Dictionary<string, object>>($"{ _logger.EventLogSource }.json", Utilities.HostUrlToFolderName(_session.Host));
        }

        /// <summary>
        /// Gets the commitment.
        /// </summary>
        /// <returns>Dictionary (string, Dictionary (string, object)).</returns>
        public async Task<Dictionary<string, Dictionary<string, object>>> GetCommitmentAsync()
        {
            var result = new Dictionary<string, Dictionary<string, object>>();
            var fileName = $"{ _logger.EventLogSource }.json";
            var data = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>(fileName, Utilities.HostUrlToFolderName(_session.Host));

            try
            {
                result = await data.ToCommitmentPropertyDictionaryAsync();
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5200, $"Critical exception while trying to process commitment data \n\n {ex}");
            }

            return result;
        }

        /// <summary>
        /// Gets the guest information of the powered on virtual machines.
        /// </summary>
        /// <returns>Dictionary (string, Dictionary (string, Dictionary (string, object))).</returns>
        public async Task<Dictionary<string, Dictionary<string, Dictionary<string, object>>>> GetGuestInformationAsync(string objectType, string virtualMachineId = null, string diskPath = null)
        {
            var result = new Dictionary<string, Dictionary<string, Dictionary<string, object>>>();
            var fileName = $"{ _logger.EventLogSource }.json";
            var data = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>(fileName, Utilities.HostUrlToFolderName(_session.Host));

            try
            {
                // Only powered-on machines are kept, by comparing the recorded
                // "runtime.powerState" value as text with the enum name. An entry without that
                // property makes FirstOrDefault return null, and reading val then throws; the
                // catch below logs it and returns an empty result, so one such entry empties the
                // whole result rather than being skipped.
                var virtualMachines = data.Where(x => x.propSet.FirstOrDefault(y => y.name == "runtime.powerState").val.ToString() == VirtualMachinePowerState.poweredOn.ToString()).Select(x => new VirtualMachine(x));
                result = await virtualMachines.ToGuestInformationPropertyDictionaryAsync(objectType, diskPath);
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5200, $"Critical exception while trying to process virtualmachine guest info data \n\n {ex}");
            }

            return result;
        }
    }

    /// <summary>
    /// Holds the host and user name that emulation works from. The host also picks the folder every
    /// recording is read from, through HostUrlToFolderName.
    /// </summary>
    public class EmulatedEvteToSession
    {
        public readonly string Host;
        public readonly string UserName;

        public Dictionary<string, PerfCounterInfo> MappedPerformanceCounters { get; set; }

        public EmulatedEvteToSession(string host, string username)
        {
            // Both values are required. Host sets the recording folder, and UserName is only used
            // for the emulated vCenter connection entry.
            Host = host ?? throw new ArgumentNullException(nameof(host));
            UserName = username ?? throw new ArgumentNullException(nameof(username));
        }
    }
}
