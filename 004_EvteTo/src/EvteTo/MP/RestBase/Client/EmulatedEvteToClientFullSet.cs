/*
 * Serves the client interface from JSON snapshot files instead of a live connection: each method
 * loads a file from a folder derived from the session's host, then returns it as is or converts
 * it. Most methods read the complete collector snapshot, a sequence of ObjectContent, filter it by
 * obj.type and pass it to conversion helpers in Utilities or extension methods. Each load sits
 * outside the try, so file errors reach the caller. Conversion errors are traced as Critical, and
 * an empty or partly built result is returned instead. Only the logger and session are shared, and
 * the calls need no particular order.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Threading.Tasks;
using VimApi_51;
using EvteTo.MP.RestBase.Client.Helpers;
using EvteTo.MP.RestBase.Client.Model;
using EvteTo.MP.RestBase.Model;
using EvteTo.MP.RestBase.Model.Inventory;
using EvteTo.MP.RestBase.Shared;
using EvteTo.MP.RestBase.Client.Extensions;

namespace EvteTo.MP.RestBase.Client
{
    /// <summary>
    /// Nothing is cached, so every method reads its file again on each call, and edits to the
    /// snapshot files show up on the next call.
    /// </summary>
    public class EmulatedEvteToClientFullSet : IEvteToClient
    {
        /// <summary>
        /// Used for trace output and, through EventLogSource, to name the file that the alarm and
        /// event methods read.
        /// </summary>
        readonly ILogger _logger;
        /// <summary>
        /// Supplies Host, which picks the snapshot folder, and UserName for the emulated connection
        /// entry.
        /// </summary>
        private readonly EmulatedEvteToSession _session;

        /// <summary>
        /// Both arguments are required; a null one throws ArgumentNullException before the startup
        /// trace with id 1000 is written.
        /// </summary>
        public EmulatedEvteToClientFullSet(EvteTo.MP.RestBase.Shared.ILogger logger, EmulatedEvteToSession session)
        {
            this._logger = logger ?? throw new ArgumentNullException(nameof(logger));
            this._session = session ?? throw new ArgumentNullException(nameof(session));
            _logger.TraceEvent(TraceEventType.Verbose,1000, "Initializing new EvteTo client in emulation mode with full set");
        }

        public async Task<IEnumerable<GenericAlarmState>> GetAlarmStatesAsync(string[] properties)
        {
            // The file name is EventLogSource plus .json, so a source named X reads X.json from
            // the host's folder; a failed load is not caught here and reaches the caller.
            return await Utilities.LoadFromFile<IEnumerable<GenericAlarmState>>(this._logger.EventLogSource + ".json", Utilities.HostUrlToFolderName(_session.Host));
        }
        public async Task<Dictionary<string, Dictionary<string, object>>> GetCommitmentAsync()
        {
            Dictionary<string, Dictionary<string, object>> result = new Dictionary<string, Dictionary<string, object>>();
            // A missing or unreadable snapshot throws to the caller, while a conversion error is
            // logged as Critical with id 5200 and the empty dictionary is returned.
            var data = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>("JalteVel EvteTo Collector Complete.json", Utilities.HostUrlToFolderName(_session.Host));
            try
            {
                result = await data.ToCommitmentPropertyDictionaryAsync();
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5200, string.Format("Critical exception while trying to process commitment data \n\n {0}", ex));
            }
            return result;
        }

        public Task<dynamic> GetCompleteDataset()
        {
            throw new NotImplementedException("Use the original client");
        }

        public async Task<IEnumerable<EvteToInstance>> GetCompleteInventoryAsync()
        {
            // Load errors propagate, while a conversion error leaves the empty array in place
            // after a Critical trace with id 5100.
            var inventory = await Utilities.LoadFromFile<ObjectContent[]>("JalteVel EvteTo Collector Complete.json", Utilities.HostUrlToFolderName(_session.Host));
            IEnumerable<EvteToInstance> instances = new EvteToInstance[] { };
            try
            {
                instances = await Utilities.ConvertObjectToInventory(inventory, _logger);
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5100, string.Format("Critical exception while trying to process emulated complete inventory. \n\n {0}", ex));
            }
            return instances;
        }


        public async Task<Dictionary<string, Dictionary<string, object>>> GetDataStoreInfoAsync(string dataObjects)
        {
            Dictionary<string, Dictionary<string, object>> result = new Dictionary<string, Dictionary<string, object>>();
           
            var datastores = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>("JalteVel EvteTo Collector Complete.json", Utilities.HostUrlToFolderName(_session.Host));
            try
            {
                // Only entries whose obj.type is Datastore are wrapped as Datastore objects and
                // converted.
                result = await Utilities.ConvertToDatastoreInfo(datastores.Where(x => x.obj.type == "Datastore").Select(x => new Datastore(x)));
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5100, string.Format("Critical exception while trying to process emulated datastore info. \n\n {0}", ex));
            }
            return result;
            
        }

        public async Task<IEnumerable<Event>> GetEventsAsync(DateTime start, DateTime end)
        {
            // Reads the same EventLogSource-named file as the alarm methods, but deserializes it
            // as Event items.
            return await Utilities.LoadFromFile<IEnumerable<Event>>(_logger.EventLogSource + ".json", Utilities.HostUrlToFolderName(_session.Host));
        }

        public async Task<Dictionary<string, Dictionary<string, Dictionary<string, object>>>> GetGuestInformationAsync(string objectType, string virtualMachineId = null, string diskPath = null)
        {
            Dictionary<string, Dictionary<string, Dictionary<string, object>>> result = new Dictionary<string, Dictionary<string, Dictionary<string, object>>>();
            var data = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>("JalteVel EvteTo Collector Complete.json", Utilities.HostUrlToFolderName(_session.Host));
            try
            {
                // Keeps only VirtualMachine entries whose runtime.powerState value prints as
                // poweredOn. An entry without that property makes FirstOrDefault return null and
                // the val access throw. Because the lazy filter runs inside the awaited
                // conversion, the catch turns this into an empty result.
                IEnumerable<VirtualMachine> virtualMachines = data
                    .Where(x => x.obj.type == "VirtualMachine" && x.propSet.FirstOrDefault(y => y.name == "runtime.powerState").val.ToString() == VirtualMachinePowerState.poweredOn.ToString())
                    .Select(x => new VirtualMachine(x));
                result = await virtualMachines.ToGuestInformationPropertyDictionaryAsync(objectType, diskPath);
                
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5200, string.Format("Critical exception while trying to process virtualmachine guest info data \n\n {0}", ex));
            }
            return result;
        }

        public async Task<Dictionary<string, Dictionary<string, Dictionary<string, object>>>> GetHardwareDiscoveryAsync(bool smallSet)
        {
            Dictionary<string, Dictionary<string, Dictionary<string, object>>> result = new Dictionary<string, Dictionary<string, Dictionary<string, object>>>();
            var data = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>("JalteVel EvteTo Collector Complete.json", Utilities.HostUrlToFolderName(_session.Host));
            try
            {
                // Only HostSystem entries reach the converter, and smallSet is passed through
                // unchanged.
                IEnumerable<ObjectContent> allHosts = data
                    .Where(x => x.obj.type == "HostSystem");
                result = await allHosts.ToHardwareDiscoveryPropertyDictionary(smallSet);
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5100, string.Format("Critical exception while trying to process emulated hardware discovery data \n\n {0}", ex));
            }
            return result;
        }

        public async Task<Dictionary<string, Dictionary<string, object>>> GetHardwareMonitoringAsync(bool smallSet)
        {
            Dictionary<string, Dictionary<string, object>> result = new Dictionary<string, Dictionary<string, object>>();
            var data = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>("JalteVel EvteTo Collector Complete.json", Utilities.HostUrlToFolderName(_session.Host));
            try
            {
                // Unlike hardware discovery, the whole snapshot is handed over without a type
                // filter.
                result = await data.ToHardwareMonitoringPropertyDictionaryAsync(smallSet);
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5100, string.Format("Critical exception while trying to process emulated hardware monitoring data \n\n {0}", ex));
            }
            return result;
        }

        public async Task<EvteToInstance> GetHostInventoryAsync()
        {
            // The root node is filled before loading, named and identified by the session host, so
            // a conversion failure still returns it, just without Children.
            EvteToInstance result = new EvteToInstance()
            {
                Name = _session.Host,
                ObjectId = _session.Host
            };
            var data = await Utilities.LoadFromFile<ObjectContent[]>("JalteVel EvteTo Collector Complete.json", Utilities.HostUrlToFolderName(_session.Host));
            try
            {
                // Children are the converted HostSystem entries.
                result.Children = await Utilities.ConvertToHostInventory(data.Where(x => x.obj.type == "HostSystem"));
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5100, string.Format("Critical exception while trying to process emulated host inventory \n\n {0}", ex));
            }
            return result;
        }

        public async Task<Dictionary<string, PerfCounterInfo>> GetMappedCounters()
        {
            // Counter metadata comes from its own file, keyed by string, and is returned as
            // loaded.
            return await Utilities.LoadFromFile<Dictionary<string, PerfCounterInfo>>("JalteVel EvteTo Collector Query PerformanceCounters.json", Utilities.HostUrlToFolderName(_session.Host));
        }

        public async Task<Dictionary<string, Dictionary<string, object>>> GetObjectDiscoveryData(string datacenterObjectId, string dataObjects)
        {
            Dictionary<string, Dictionary<string, object>> result = new Dictionary<string, Dictionary<string, object>>();

            var data = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>("JalteVel EvteTo Collector Complete.json", Utilities.HostUrlToFolderName(_session.Host));
            try
            {
                // dataObjects is XML, and its parsed entries supply the Type names that select
                // which objects become discovery entries.
                var xmlProperties = XmlPropertyHelper.GetXmlDataObjectsFromXml(dataObjects);
                // Entries pass through FilterParentlessObjects before conversion, and the filtered
                // sequence replaces data.
                data = await Utilities.FilterParentlessObjects(data, _logger);
                result = await data.ToDiscoveryPropertyDictionaryAsync(xmlProperties.Select(x => x.Type).ToList(), _logger);
                // When the requested types include Connection, one more entry is added, keyed by
                // the Url of a VCenter built from the session host and user name with "*" as its
                // third argument.
                if (xmlProperties.Select(x => x.Type).Contains("Connection"))
                {
                    VCenter vCenter = new VCenter(_session.Host, _session.UserName, "*", null)
                    {
                        VCenterMOR = null
                    };
                    // Add throws if that key is already present; the catch then logs it, and the
                    // discovery entries already assigned are returned without the connection
                    // entry.
                    result.Add(vCenter.Url, await vCenter.ToDiscoveryPropertyDictionaryAsync());
                }
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5100, string.Format("Critical exception while trying to process emulated object discovery data \n\n {0}", ex));
            }
            return result;
        }

        public async Task<Dictionary<string, Dictionary<string, object>>> GetObjectMonitoringData(string datacenterObjectId, string dataObjects)
        {
            var result = new Dictionary<string, Dictionary<string, object>>();

            var data = await Utilities.LoadFromFile<IEnumerable<ObjectContent>>("JalteVel EvteTo Collector Complete.json", Utilities.HostUrlToFolderName(_session.Host));
            try
            {
                var xmlProperties = XmlPropertyHelper.GetXmlDataObjectsFromXml(dataObjects);
                data = await Utilities.FilterParentlessObjects(data, _logger);
                // Uses the same parsing and filtering as discovery but builds monitoring
                // properties and adds no connection entry; failures are traced with id 5200.
                result = await data.ToMonitoringPropertyDictionaryAsync(xmlProperties.Select(x => x.Type).ToList(), _logger);
            }
            catch (Exception ex)
            {
                _logger.TraceEvent(TraceEventType.Critical, 5200, string.Format("Critical exception while trying to process emulated object discovery data \n\n {0}", ex));
            }
            return result;
        }

        public async Task<IEnumerable<PerfEntityMetricBase>> GetPerformanceMetricsAsync(string entityType, string[] counterNames, string format)
        {
            // Performance samples come from a separate snapshot file and are returned as loaded.
            return await Utilities.LoadFromFile<IEnumerable<PerfEntityMetricBase>>("JalteVel EvteTo Collector Complete Performance.json", Utilities.HostUrlToFolderName(_session.Host));
        }

        public async Task<IEnumerable<GenericAlarmState>> GetTriggeredAlarmStatesAsync(string[] properties)
        {
            return await Utilities.LoadFromFile<IEnumerable<GenericAlarmState>>(this._logger.EventLogSource + ".json", Utilities.HostUrlToFolderName(_session.Host));
        }

        public Task<IEnumerable<ScriptOutputData<IEnumerable<WmiPerformanceData>>>> RunScriptOnGuestOsAsync(string guestUsername, string guestPassword, string[] virtualMachineIds)
        {
            throw new NotImplementedException();
        }

        public async Task<Dictionary<string, object>> TestConnectionAsync()
        {
            // The connection test result is the dictionary loaded from its own file.
            return await Utilities.LoadFromFile<Dictionary<string, object>>("JalteVel EvteTo Collector ConnectionTest.json", Utilities.HostUrlToFolderName(_session.Host));
        }
    }
    
}
