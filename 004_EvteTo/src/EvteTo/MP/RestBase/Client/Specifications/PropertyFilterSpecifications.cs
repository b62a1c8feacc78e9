/*
 * Builds the property and traversal specifications for the VimApi_51 property collector: which
 * properties to fetch for each managed object type, and which reference paths to follow from a
 * starting object. Each named getter builds one list of PropertySpec entries on first call, caches
 * it in a static field and returns that same instance on later calls.
 * GetAllProductionPropertyFilterSpec calls seven of these getters and merges their entries into
 * one spec per type. The custom helpers wrap a caller's type, paths and root object into a single
 * filter, and BuildFullTraversal returns a set of traversals, linked by name, that walks the
 * inventory from folders down to virtual machines.
 */
using System.Collections;
using System;
using System.Collections.Generic;
using VimApi_51;
using System.Linq;
using EvteTo.MP.RestBase.Client.Constants;

namespace EvteTo.MP.RestBase.Client.Specifications
{
	public static class PropertyFilterSpecifications
	{
		// Property is used to retrieve all child VM of host while discovery
		private static IEnumerable<PropertySpec> _fullInventoryPropertySpecification = null;

		/// <summary>
		/// Each cache field stays null until its getter first runs and then holds the built list
		/// for the rest of the process; no code here resets it, so edits to a path array only take
		/// effect after a restart.
		/// </summary>
		private static IEnumerable<PropertySpec> _discoveryPropertyFilterSpecification = null;

		private static IEnumerable<PropertySpec> _monitoringPropertyFilterSpecification = null;

		private static IEnumerable<PropertySpec> _hardwareDiscoveryPropertyFilterSpecification = null;

		private static IEnumerable<PropertySpec> _hardwareMonitoringPropertyFilterSpecification = null;

		private static IEnumerable<PropertySpec> _resourceCommitmentPropertyFilterSpecification = null;

		private static IEnumerable<PropertySpec> _guestInformationPropertyFilterSpecification = null;

		private static IEnumerable<PropertySpec> _allPropertyFilterSpecification = null;



		/// <summary>
		/// Fetches only names, parent links and child-reference properties (hostFolder, vm, host,
		/// childEntity), which is enough to rebuild the inventory tree without loading
		/// configuration or status data.
		/// </summary>
		public static IEnumerable<PropertySpec> GetFullInventoryPropertySpec()
		{
			if (_fullInventoryPropertySpecification != null)
				return _fullInventoryPropertySpecification;

			// Entries are added in a fixed order, and that order is what callers see when they
			// enumerate the cached list.
			var spec = new List<PropertySpec>();

			var dcSpec = new PropertySpec
			{
				type = "Datacenter",
				pathSet = new string[]
				{
					"name",
					"parent",
					"datastore",
					"hostFolder"
				}
			};
			spec.Add(dcSpec);

			var hsSpec = new PropertySpec
			{
				type = "HostSystem",
				pathSet = new string[]
				{
					"name",
					"parent",
					"hardware.cpuInfo",
					"vm"
				}
			};
			spec.Add(hsSpec);

			var vmSpec = new PropertySpec
			{
				type = "VirtualMachine",
				pathSet = new string[]
				{
					"name",
					"parent"
				}
			};
			spec.Add(vmSpec);
			var crPropertyValue = new PropertySpec
			{
				type = "ClusterComputeResource",
				pathSet = new string[]
				{
					"name",
					"parent",
					"host"
				}
			};
			spec.Add(crPropertyValue);

			var computeResourcePropertyValue = new PropertySpec
			{
				type = "ComputeResource",
				pathSet = new string[]
				{
					"name",
					"parent",
					"host"
				}
			};
			spec.Add(computeResourcePropertyValue);

			var folderPropertyValue = new PropertySpec
			{
				type = "Folder",
				pathSet = new string[]
				{
					"name",
					"parent",
					"childEntity"
				}
			};
			spec.Add(folderPropertyValue);

			_fullInventoryPropertySpecification = spec;

			return _fullInventoryPropertySpecification;
		}

		/// <summary>
		/// Covers ten object types and is the widest of the hand-built lists; its type order also
		/// decides the type order of the merged production spec, because discovery is concatenated
		/// first there.
		/// </summary>
		public static IEnumerable<PropertySpec> GetDiscoveryPropertyFilterSpec()
		{
			if (_discoveryPropertyFilterSpecification != null)
				return _discoveryPropertyFilterSpecification;

			var spec = new List<PropertySpec>();

			var dcSpec = new PropertySpec
			{
				type = "Datacenter",
				pathSet = new string[]
				{
					"name",
					"parent",
					"datastore",
					"hostFolder"
				}
			};
			spec.Add(dcSpec);

			var dsSpec = new PropertySpec
			{
				type = "Datastore",
				pathSet = new string[]
				{
					"name",
					"parent",
					"summary",
					"overallStatus"
				}
			};
			spec.Add(dsSpec);

			// Dotted paths such as "hardware.cpuInfo" ask for that nested property alone rather
			// than the whole "hardware" object, which keeps the host payload smaller.
			var hsSpec = new PropertySpec
			{
				type = "HostSystem",
				pathSet = new string[]
				{
					"name",
					"parent",
					"configStatus",
					"configIssue",
					"overallStatus",
					"hardware.cpuInfo",
					"hardware.memorySize",
					"hardware.systemInfo.otherIdentifyingInfo",
					"config.network.dnsConfig",
					"config.network.pnic",
					"summary.hardware",
					// Config Product propertyname is required for OS Details like version/build/vendor/locale/osType
					"config.product",
					// Config Service propertyname is required to get MOR details of services running on host.
					"config.service",
					"vm"
				}
			};
			spec.Add(hsSpec);

			// Here "config" and "guest" are requested whole, so each virtual machine returns its
			// full configuration and guest data; "summary.config" is also listed even though it
			// overlaps that data in part.
			var vmSpec = new PropertySpec
			{
				type = "VirtualMachine",
				pathSet = new string[]
				{
					"name",
					"parent",
					"resourcePool",
					"runtime.host",
					"config",
					// summary.config prop name required to get OS Details guestId,guestFullName,hwVersion.
					"summary.config",
					"resourceConfig",
					"guest",
					"availableField",
					"customValue",
					"snapshot",
					"tag"
				}
			};
			spec.Add(vmSpec);

			var rpSpec = new PropertySpec
			{
				type = "ResourcePool",
				pathSet = new string[]
				{
					"name",
					"parent",
					"overallStatus",
					"vm"
				}
			};
			spec.Add(rpSpec);

			var crPropertyValue = new PropertySpec
			{
				type = "ClusterComputeResource",
				pathSet = new string[]
				{
					"name",
					"parent",
					"host",
					"overallStatus"
				}
			};
			spec.Add(crPropertyValue);

			var computeResourcePropertyValue = new PropertySpec
			{
				type = "ComputeResource",
				pathSet = new string[]
				{
					"name",
					"parent",
					"host",
					"resourcePool"
				}
			};
			spec.Add(computeResourcePropertyValue);

			var networkPropertyValue = new PropertySpec
			{
				type = "Network",
				pathSet = new string[]
				{
					"name",
					"summary",
					"overallStatus",
					"parent"
				}
			};
			spec.Add(networkPropertyValue);

			var vdsPropertyValue = new PropertySpec
			{
				type = "EvtetoDistributedVirtualSwitch",
				pathSet = new string[]
				{
					"name",
					"configStatus",
					"overallStatus",
					"summary",
					"parent"
				}
			};
			spec.Add(vdsPropertyValue);

			var folderPropertyValue = new PropertySpec
			{
				type = "Folder",
				pathSet = new string[]
				{
					"name",
					"parent",
					"childEntity"
				}
			};
			spec.Add(folderPropertyValue);

			_discoveryPropertyFilterSpecification = spec;

			return _discoveryPropertyFilterSpecification;
		}

		/// <summary>
		/// Targets status and state rather than inventory detail: overall and config status, power
		/// and connection state, host health sensor readings, and the datastore and VM references
		/// needed to relate objects.
		/// </summary>
		public static IEnumerable<PropertySpec> GetMonitoringPropertyFilterSpec()
		{
			if (_monitoringPropertyFilterSpecification != null)
				return _monitoringPropertyFilterSpecification;

			var spec = new List<PropertySpec>();

			var dcSpec = new PropertySpec
			{
				type = "Datacenter",
				pathSet = new string[]
				{
					"name",
					"datastore",
					"overallStatus",
					"parent"
				}
			};
			spec.Add(dcSpec);

			var dsSpec = new PropertySpec
			{
				type = "Datastore",
				pathSet = new string[]
				{
					"name",
					"parent",
					"summary",
					"overallStatus",
					"host"
				}
			};
			spec.Add(dsSpec);

			// The health sensor and hardware status paths here also appear in both hardware specs,
			// so monitoring and hardware callers receive the same sensor data for hosts.
			var hsSpec = new PropertySpec
			{
				type = "HostSystem",
				pathSet = new string[]
				{
					"name",
					"parent",
					"overallStatus",
					"configStatus",
					"configIssue",
					"config.service",
					"runtime.powerState",
					"runtime.connectionState",
					"runtime.healthSystemRuntime.systemHealthInfo.numericSensorInfo",
					"runtime.healthSystemRuntime.hardwareStatusInfo.cpuStatusInfo",
					"runtime.healthSystemRuntime.hardwareStatusInfo.memoryStatusInfo",
					"summary.runtime.healthSystemRuntime.hardwareStatusInfo.storageStatusInfo",
					"datastore",
					"vm"
				}
			};
			spec.Add(hsSpec);

			var vmSpec = new PropertySpec
			{
				type = "VirtualMachine",
				pathSet = new string[]
				{
					"name",
					"parent",
					"overallStatus",
					"guest",
					"runtime.powerState",
					"runtime.host",
					"snapshot"
				}
			};
			spec.Add(vmSpec);

			var rpSpec = new PropertySpec
			{
				type = "ResourcePool",
				pathSet = new string[]
				{
					"name",
					"parent",
					"overallStatus"
				}
			};
			spec.Add(rpSpec);

			var crPropertyValue = new PropertySpec
			{
				type = "ClusterComputeResource",
				pathSet = new string[]
				{
					"name",
					"parent",
					"overallStatus"
				}
			};
			spec.Add(crPropertyValue);

			// ComputeResource requests only name and parent here, unlike discovery, which also
			// asks for host and resourcePool.
			var computeResourcePropertyValue = new PropertySpec
			{
				type = "ComputeResource",
				pathSet = new string[]
				{
					"name",
					"parent"
				}
			};
			spec.Add(computeResourcePropertyValue);

			var networkPropertyValue = new PropertySpec
			{
				type = "Network",
				pathSet = new string[]
				{
					"name",
					"parent",
					"summary",
					"overallStatus"
				}
			};
			spec.Add(networkPropertyValue);

			var vdsPropertyValue = new PropertySpec
			{
				type = "EvtetoDistributedVirtualSwitch",
				pathSet = new string[]
				{
					"name",
					"parent",
					"configStatus",
					"overallStatus",
					"summary"
				}
			};
			spec.Add(vdsPropertyValue);

			var folderPropertyValue = new PropertySpec
			{
				type = "Folder",
				pathSet = new string[]
				{
					"name",
					"parent",
					"childEntity"
				}
			};
			spec.Add(folderPropertyValue);

			_monitoringPropertyFilterSpecification = spec;

			return _monitoringPropertyFilterSpecification;
		}

		/// <summary>
		/// Holds a single HostSystem entry, so a filter built from it returns host sensors, CPU and
		/// memory status, storage status and physical NICs and nothing for any other type.
		/// </summary>
		public static IEnumerable<PropertySpec> GetHardwareDiscoveryPropertyFilterSpec()
		{
			if (_hardwareDiscoveryPropertyFilterSpecification != null)
				return _hardwareDiscoveryPropertyFilterSpecification;

			var spec = new List<PropertySpec>();

			var hsSpec = new PropertySpec
			{
				type = "HostSystem",
				pathSet = new string[]
				{
					"name",
					"runtime.healthSystemRuntime.systemHealthInfo.numericSensorInfo",
					"runtime.healthSystemRuntime.hardwareStatusInfo.cpuStatusInfo",
					"config.network.pnic",
					"summary.runtime.healthSystemRuntime.hardwareStatusInfo.storageStatusInfo",
					"runtime.healthSystemRuntime.hardwareStatusInfo.memoryStatusInfo"
				}
			};
			spec.Add(hsSpec);

			_hardwareDiscoveryPropertyFilterSpecification = spec;

			return _hardwareDiscoveryPropertyFilterSpecification;
		}

		/// <summary>
		/// Same sensor paths as hardware discovery plus "hardware.memorySize" and
		/// "hardware.cpuInfo", so memory and CPU capacity arrive in the same update as the sensor
		/// readings.
		/// </summary>
		public static IEnumerable<PropertySpec> GetHardwareMonitoringPropertyFilterSpec()
		{
			if (_hardwareMonitoringPropertyFilterSpecification != null)
				return _hardwareMonitoringPropertyFilterSpecification;

			var spec = new List<PropertySpec>();

			var hsSpec = new PropertySpec
			{
				type = "HostSystem",
				pathSet = new string[]
				{
					"name",
					"hardware.memorySize",
					"hardware.cpuInfo",
					"runtime.healthSystemRuntime.systemHealthInfo.numericSensorInfo",
					"runtime.healthSystemRuntime.hardwareStatusInfo.cpuStatusInfo",
					"runtime.healthSystemRuntime.hardwareStatusInfo.memoryStatusInfo",
					"config.network.pnic",
					"summary.runtime.healthSystemRuntime.hardwareStatusInfo.storageStatusInfo"
				}
			};
			spec.Add(hsSpec);

			_hardwareMonitoringPropertyFilterSpecification = spec;

			return _hardwareMonitoringPropertyFilterSpecification;
		}

		/// <summary>
		/// Asks for neither name nor parent, so results can only be tied to a virtual machine
		/// through the object reference returned with each result.
		/// </summary>
		public static IEnumerable<PropertySpec> GetGuestInformationPropertyFilterSpec()
		{
			if (_guestInformationPropertyFilterSpecification != null)
				return _guestInformationPropertyFilterSpecification;

			var spec = new List<PropertySpec>();

			// Both "guest.disk" and "guest" are listed; they are different strings, so the merge
			// in GetAllProductionPropertyFilterSpec keeps both.
			var vmSpec = new PropertySpec
			{
				type = "VirtualMachine",
				pathSet = new string[]
				{
					"guest.disk",
					"runtime.powerState",
					"guest"
				}
			};
			spec.Add(vmSpec);

			_guestInformationPropertyFilterSpecification = spec;

			return _guestInformationPropertyFilterSpecification;
		}

		/// <summary>
		/// Gathers the figures needed to compare allocation against capacity: host memory, core
		/// count and hyperthreading state, per-VM memory and CPU settings with runtime usage,
		/// datastore capacity, free and uncommitted space, and cluster host and datastore
		/// membership.
		/// </summary>
		public static IEnumerable<PropertySpec> GetResourceCommitmentPropertyFilterSpec()
		{
			if (_resourceCommitmentPropertyFilterSpecification != null)
				return _resourceCommitmentPropertyFilterSpecification;

			var spec = new List<PropertySpec>();

			var hsSpec = new PropertySpec
			{
				type = "HostSystem",
				pathSet = new string[]
				{
					"name",
					"hardware.memorySize",
					"hardware.cpuInfo.numCpuCores",
					"config.hyperThread.active"
				}
			};
			spec.Add(hsSpec);

			var vmSpec = new PropertySpec
			{
				type = "VirtualMachine",
				pathSet = new string[]
				{
					"name",
					"config.hardware.memoryMB",
					"config.hardware.numCPU",
					"config.memoryAllocation",
					"config.initialOverhead",
					"runtime.host",
					"runtime.maxMemoryUsage",
					"runtime.powerState",
					"summary.quickStats",
					"storage.perDatastoreUsage"
				}
			};
			spec.Add(vmSpec);

			var dsPropertyValue = new PropertySpec
			{
				type = "Datastore",
				pathSet = new string[]
				{
					"name",
					"summary.capacity",
					"summary.uncommitted",
					"summary.freeSpace"
				}
			};
			spec.Add(dsPropertyValue);

			var crPropertyValue = new PropertySpec
			{
				type = "ClusterComputeResource",
				pathSet = new string[]
				{
					"name",
					"host",
					"datastore"
				}
			};
			spec.Add(crPropertyValue);

			_resourceCommitmentPropertyFilterSpecification = spec;

			return _resourceCommitmentPropertyFilterSpecification;
		}

		/// <summary>
		/// Rebuilt on every call; only the seven source lists are cached, so the merged list is a
		/// new object each time while its source PropertySpec instances are shared.
		/// </summary>
		public static Tuple<IEnumerable<string>, IEnumerable<PropertySpec>> GetAllProductionPropertyFilterSpec()
		{
			var psDiscovery = GetDiscoveryPropertyFilterSpec();
			var psFullInventory = GetFullInventoryPropertySpec();
			var psMonitoring = GetMonitoringPropertyFilterSpec();
			var psHardwareDiscovery = GetHardwareDiscoveryPropertyFilterSpec();
			var psHardwareMonitoring = GetHardwareMonitoringPropertyFilterSpec();
			var psResourceCommitment = GetResourceCommitmentPropertyFilterSpec();
			var psGuestInformation = GetGuestInformationPropertyFilterSpec();

			// Concatenation order matters because Distinct keeps the first occurrence: types come
			// out in discovery order (Datacenter, Datastore, HostSystem, VirtualMachine,
			// ResourcePool, ClusterComputeResource, ComputeResource, Network,
			// EvtetoDistributedVirtualSwitch, Folder), and no later list adds a new type, so ten
			// types result.
			var propertySpecs = psDiscovery.Concat(psFullInventory).Concat(psMonitoring).Concat(psHardwareDiscovery).Concat(psHardwareMonitoring).Concat(psResourceCommitment).Concat(psGuestInformation);

			// This query is deferred, so it is evaluated again each time the returned tuple's
			// first item is enumerated; the source lists are cached, so it yields the same ten
			// types each time.
			var uniquePropertyTypes = propertySpecs.Select(x => x.type).Distinct();
			var allPropertySpecs = new List<PropertySpec>();
			foreach (var type in uniquePropertyTypes)
			{
				// Paths for one type are unioned by exact string match in first-seen order; for
				// ClusterComputeResource, discovery gives name, parent, host, overallStatus, full
				// inventory and monitoring add nothing new, and resource commitment adds
				// datastore, giving five paths.
				var reqPathSet = propertySpecs.Where(x => x.type == type).SelectMany(y => y.pathSet).Distinct().ToArray();
				allPropertySpecs.Add(new PropertySpec() { type = type, pathSet = reqPathSet });
			}

			// Item1 is the list of type names and Item2 holds one PropertySpec per type, in the
			// same order.
			return new Tuple<IEnumerable<string>, IEnumerable<PropertySpec>>(uniquePropertyTypes, allPropertySpecs);
		}

		/// <summary>
		/// The path arrays come from EvteToProperties constants and are shared by reference, not
		/// copied.
		/// </summary>
		public static IEnumerable<PropertySpec> GetAllPropertyFilterSpec()
		{
			// Unlike the production merge, this list also covers DistributedVirtualPortgroup but
			// has no Network or ComputeResource entry.
			if (_allPropertyFilterSpecification != null)
				return _allPropertyFilterSpecification;

			var spec = new List<PropertySpec>();

			var dcSpec = new PropertySpec
			{
				type = "Datacenter",
				pathSet = EvteToProperties.ALL_DATACENTER_PROPERTIES
			};
			spec.Add(dcSpec);

			var hsSpec = new PropertySpec
			{
				type = "HostSystem",
				pathSet = EvteToProperties.ALL_HOST_PROPERTIES
			};
			spec.Add(hsSpec);

			var folderPropertyValue = new PropertySpec
			{
				type = "Folder",
				pathSet = EvteToProperties.ALL_FOLDER_PROPERTIES
			};
			spec.Add(folderPropertyValue);

			var dsPropertyValue = new PropertySpec
			{
				type = "Datastore",
				pathSet = EvteToProperties.ALL_DATASTORE_PROPERTIES
			};
			spec.Add(dsPropertyValue);

			var vmSpec = new PropertySpec
			{
				type = "VirtualMachine",
				pathSet = EvteToProperties.ALL_VM_PROPERTIES
			};
			spec.Add(vmSpec);

			var rpSpec = new PropertySpec
			{
				type = "ResourcePool",
				pathSet = EvteToProperties.ALL_RESOURCEPOOL_PROPERTIES
			};
			spec.Add(rpSpec);

			var crPropertyValue = new PropertySpec
			{
				type = "ClusterComputeResource",
				pathSet = EvteToProperties.ALL_CLUSTERCOMPUTERESOURCE_PROPERTIES
			};
			spec.Add(crPropertyValue);

			var vdsPropertyValue = new PropertySpec
			{
				type = "EvtetoDistributedVirtualSwitch",
				pathSet = EvteToProperties.ALL_DISTRIBUTEDVIRTUALSWITCH_PROPERTIES
			};
			spec.Add(vdsPropertyValue);

			var dvpgPropertyValue = new PropertySpec
			{
				type = "DistributedVirtualPortgroup",
				pathSet = EvteToProperties.ALL_DISTRIBUTEDVIRTUALPORTGROUP_PROPERTIES
			};
			spec.Add(dvpgPropertyValue);

			_allPropertyFilterSpecification = spec;

			return _allPropertyFilterSpecification;
		}

		/// <summary>
		/// Convenience overload that passes no traversal, so the filter covers the root object
		/// alone.
		/// </summary>
		public static PropertyFilterSpec[] GetCustomPropertyFilter(string propertyType, string[] propertyNames, ManagedObjectReference objSpec)
		{
			return GetCustomPropertyFilter(propertyType, propertyNames, objSpec, null);
		}

		public static PropertyFilterSpec[] GetCustomPropertyFilter(string propertyType, string[] propertyNames, ManagedObjectReference objSpec, TraversalSpec objTraversalSpec)
		{
			PropertyFilterSpec filterSpec;

			// With all set to false only the listed paths are requested; propertyNames is stored
			// as given, so the caller's array becomes part of the filter.
			var propertySpec = new PropertySpec()
			{
				all = false,
				type = propertyType,
				pathSet = propertyNames
			};

			var objSpecification = new ObjectSpec
			{
				obj = objSpec
			};

			// Only with a traversal does the object spec get a selectSet; skip set to false makes
			// the root object's own properties come back alongside the objects the traversal
			// reaches.
			if (objTraversalSpec != null)
			{
				objSpecification.skip = false;
				objSpecification.selectSet = new SelectionSpec[]
						   {
								objTraversalSpec
						   };
			}

			// The filter always holds exactly one property spec and one object spec, so it fetches
			// a single type from a single starting point; other types reached by the traversal
			// only guide the walk.
			filterSpec = new PropertyFilterSpec
			{
				propSet = new PropertySpec[]
				   {
						propertySpec
				   },
				objectSet = new ObjectSpec[]
				   {
						objSpecification
				   }
			};

			// Wrapped in a one-element array to match calls that take an array of filter specs.
			return new PropertyFilterSpec[] { filterSpec };
		}

		/// <summary>
		/// Convenience overload with no extra traversal, so the built spec carries only its one
		/// named back-reference.
		/// </summary>
		public static TraversalSpec GetCustomTraversalSpec(string typeObj, string nameTraversalSpec, string propertyName, string nameSelectSet)
		{
			return GetCustomTraversalSpec(typeObj, nameTraversalSpec, propertyName, nameSelectSet, null);
		}

		public static TraversalSpec GetCustomTraversalSpec(string typeObj, string nameTraversalSpec, string propertyName, string nameSelectSet, TraversalSpec selectionTravelSpec)
		{
			// Follows propertyName on objects of typeObj; skip set to false means the objects this
			// step reaches are also reported.
			var childTraverSpec = new TraversalSpec
			{
				type = typeObj,
				name = nameTraversalSpec,
				path = propertyName,
				skip = false
			};
			// The plain SelectionSpec always sits at index 0 in both branches, so index 0 can be
			// named afterwards; a supplied traversal becomes the second entry and is embedded as a
			// full object rather than by name.
			if (selectionTravelSpec != null)
				childTraverSpec.selectSet = new SelectionSpec[] { new SelectionSpec(), selectionTravelSpec };
			else
				childTraverSpec.selectSet = new SelectionSpec[] { new SelectionSpec() };
			// The SelectionSpec only names another traversal; when nameSelectSet equals
			// nameTraversalSpec, as in GetDataStoreFolderTraversalSpec, the step refers to itself
			// and repeats at every level.
			childTraverSpec.selectSet[0].name = nameSelectSet;
			return childTraverSpec;
		}

		/// <summary>
		/// Folder to childEntity, repeated by naming itself, so nested folders are walked to any
		/// depth and their non-folder children, such as datastores, are reached but not traversed
		/// further.
		/// </summary>
		public static TraversalSpec GetDataStoreFolderTraversalSpec()
		{
			return GetCustomTraversalSpec("Folder",
				"datastoreFolderToDataStore", "childEntity", "datastoreFolderToDataStore");
		}

		/// <summary>
		/// Each SelectionSpec refers to another traversal by name, and names resolve against the
		/// specs returned together here, so the names and the returned array must stay in step; a
		/// name with no matching spec in the array breaks the chain at that point.
		/// </summary>
		public static VimApi_51.SelectionSpec[] BuildFullTraversal()
		{
			// A leaf step with no selectSet: it reaches a pool's virtual machines and stops there.
			var rpToVM = new VimApi_51.TraversalSpec
			{
				name = "rpToVm",
				type = "ResourcePool",
				path = "vm",
				skip = false,
				skipSpecified = true
			};

			// Refers to itself and to rpToVm, so nested resource pools are visited at every depth
			// and each one's VMs are collected.
			var rpToRp = new VimApi_51.TraversalSpec
			{
				name = "rpToRp",
				type = "ResourcePool",
				path = "resourcePool",
				skip = false,
				skipSpecified = true,
				selectSet = new VimApi_51.SelectionSpec[]
				   {
		  new VimApi_51.SelectionSpec(),
		  new VimApi_51.SelectionSpec()
		  }
			};
			rpToRp.selectSet[0].name = "rpToRp";
			rpToRp.selectSet[1].name = "rpToVm";

			// Enters a compute resource's root pool, then hands off to rpToRp and rpToVm for the
			// rest of the pool tree.
			var crToRp = new VimApi_51.TraversalSpec
			{
				name = "crToRp",
				type = "ComputeResource",
				path = "resourcePool",
				skip = false,
				skipSpecified = true,
				selectSet = new VimApi_51.SelectionSpec[]
				   {
		  new VimApi_51.SelectionSpec(),
		  new VimApi_51.SelectionSpec()
		  }
			};
			crToRp.selectSet[0].name = "rpToRp";
			crToRp.selectSet[1].name = "rpToVm";

			// Leads from a cluster or standalone compute resource to its hosts.
			var crToH = new VimApi_51.TraversalSpec
			{
				name = "crToH",
				type = "ComputeResource",
				path = "host",
				skip = false,
				skipSpecified = true
			};

			// Returns into the datacenter's host folder and continues with visitFolders, which is
			// how the walk moves from a datacenter into clusters and hosts.
			var dcToHf = new VimApi_51.TraversalSpec
			{
				name = "dcToHf",
				type = "Datacenter",
				path = "hostFolder",
				skip = false,
				selectSet = new VimApi_51.SelectionSpec[]
				   {
		  new VimApi_51.SelectionSpec()
		  }
			};
			dcToHf.selectSet[0].name = "visitFolders";

			var dcToVmf = new VimApi_51.TraversalSpec
			{
				name = "dcToVmf",
				type = "Datacenter",
				path = "vmFolder",
				skip = false,
				skipSpecified = true,
				selectSet = new VimApi_51.SelectionSpec[]
				   {
		  new VimApi_51.SelectionSpec()
		  }
			};
			dcToVmf.selectSet[0].name = "visitFolders";

			// Reaches a host's virtual machines; a sample full path is root Folder, visitFolders,
			// Datacenter, dcToHf, host folder, visitFolders, ClusterComputeResource, crToH,
			// HostSystem, HToVm, VirtualMachine.
			var HToVm = new VimApi_51.TraversalSpec
			{
				name = "HToVm",
				type = "HostSystem",
				path = "vm",
				skip = false,
				skipSpecified = true
                , selectSet = new VimApi_51.SelectionSpec[]
                {
					new VimApi_51.SelectionSpec()
		   }
            };
            HToVm.selectSet[0].name = "visitFolders";


            // vAppToVM collects a vApp's virtual machines, and vAppToVApp follows the vApp's
            // resourcePool property and names itself and vAppToVM, so nested vApps and their VMs
            // are reached at any depth.
            var vAppToVM = new VimApi_51.TraversalSpec
			{
				name = "vAppToVM",
				type = "VirtualApp",
				path = "vm"
			};

			// This will retrieve vApp to its vApp child object
			var vAppToVApp = new VimApi_51.TraversalSpec
			{
				name = "vAppToVApp",
				type = "VirtualApp",
				path = "resourcePool",
				selectSet = new VimApi_51.SelectionSpec[] {
					new VimApi_51.SelectionSpec {name="vAppToVApp"},
					new VimApi_51.SelectionSpec {name="vAppToVM"}
					}
			};


			// Follows the datacenter's datastore folder and continues with visitFolders, so
			// datastores in nested folders are also reached.
			var dcToDsf = new VimApi_51.TraversalSpec
			{
				name = "dcToDsf",
				type = "Datacenter",
				path = "datastoreFolder",
				skip = false,
				skipSpecified = true,
				selectSet = new VimApi_51.SelectionSpec[]
				   {
		  new VimApi_51.SelectionSpec()
		  }
			};
			dcToDsf.selectSet[0].name = "visitFolders";


			// Central hub of the walk: from each folder's children it can take any of the ten
			// listed steps, and each step applies only to children whose type matches that
			// traversal's type.
			var visitFolders = new VimApi_51.TraversalSpec
			{
				name = "visitFolders",
				type = "Folder",
				path = "childEntity",
				skip = false,
				skipSpecified = true,
				selectSet = new VimApi_51.SelectionSpec[]
				   {
		  new VimApi_51.SelectionSpec(),
		  new VimApi_51.SelectionSpec(),
		  new VimApi_51.SelectionSpec(),
		  new VimApi_51.SelectionSpec(),
		  new VimApi_51.SelectionSpec(),
		  new VimApi_51.SelectionSpec(),
		  new VimApi_51.SelectionSpec(),
		  new VimApi_51.SelectionSpec(),
		  new VimApi_51.SelectionSpec(),
		  new VimApi_51.SelectionSpec()
		  }
			};
			// The selectSet array above has exactly ten slots, so adding another named step here
			// also means enlarging that array, or the assignment throws an
			// IndexOutOfRangeException.
			visitFolders.selectSet[0].name = "visitFolders";
			visitFolders.selectSet[1].name = "dcToHf";
			visitFolders.selectSet[2].name = "dcToVmf";
			visitFolders.selectSet[3].name = "crToH";
			visitFolders.selectSet[4].name = "crToRp";
			visitFolders.selectSet[5].name = "HToVm";
			visitFolders.selectSet[6].name = "rpToVm";
            visitFolders.selectSet[7].name = "vAppToVM";
            visitFolders.selectSet[8].name = "vAppToVApp";
            visitFolders.selectSet[9].name = "dcToDsf";

			// visitFolders comes first, and the full array of eleven specs is meant to be used as
			// one selectSet so that every name referenced above resolves.
			return new VimApi_51.SelectionSpec[] { visitFolders, dcToDsf, dcToVmf, dcToHf, crToH, crToRp, rpToRp, HToVm, rpToVM, vAppToVM ,vAppToVApp};
        }
    }
}
