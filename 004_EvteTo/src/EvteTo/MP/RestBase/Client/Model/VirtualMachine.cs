/*
 * Wraps one virtual machine's retrieved properties. The constructor reads each known entry from
 * propSet by exact name into a read-only property, and a missing entry or one of another type
 * leaves that property null. CustomFields and RunningSnapshotCount are derived on first read and
 * cached. CustomFields pairs each availableField definition with its string value from customValue
 * by key. RunningSnapshotCount walks the snapshot tree to see how deep the current snapshot sits,
 * keeping its progress in the foundIt field, which only the constructor clears.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using VimApi_51;
using EvteTo.MP.Commons;

namespace EvteTo.MP.RestBase.Client.Model
{
    public class VirtualMachine : EvteToBaseObject
    {
        public VirtualMachine(ObjectContent obj)
            : base(obj)
        {
            // The snapshot count depends on this starting false, since the walk only ever sets it
            // to true.
            this.foundIt = false;

            SnapshotInfo = obj.propSet.FirstOrDefault(x => x.name == "snapshot")?.val as VirtualMachineSnapshotInfo;
            GuestInfo = obj.propSet.FirstOrDefault(x => x.name == "guest")?.val as GuestInfo;
            GuestDisks = obj.propSet.FirstOrDefault(x => x.name == "guest.disk")?.val as IEnumerable<GuestDiskInfo>;
            ConfigInfo = obj.propSet.FirstOrDefault(x => x.name == "config")?.val as VirtualMachineConfigInfo;
            ConfigSummary =
                obj.propSet.FirstOrDefault(x => x.name == "summary.config")?.val as VirtualMachineConfigSummary;
            Capability = obj.propSet.FirstOrDefault(x => x.name == "capability")?.val as VirtualMachineCapability;
            UsageOnDataStore =
                obj.propSet.FirstOrDefault(x => x.name == "storage.perDatastoreUsage")?.val as
                    VirtualMachineUsageOnDatastore[];
            ResourceConfig =
                obj.propSet.FirstOrDefault(x => x.name == "resourceConfig")?.val as ResourceConfigSpec;
            Runtime = obj.propSet.FirstOrDefault(x => x.name == "runtime")?.val as VirtualMachineRuntimeInfo;
            Host = obj.propSet.FirstOrDefault(x => x.name == "runtime.host")?.val as ManagedObjectReference;
            Summary = obj.propSet.FirstOrDefault(x => x.name == "summary")?.val as VirtualMachineSummary;
            VirtualMachinePowerState powerState;
            // With no entry the string is null and TryParse returns false, so PowerState stays
            // null rather than taking a default state.
            if (Enum.TryParse(obj.propSet.FirstOrDefault(x => x.name == "runtime.powerState")?.val?.ToString(), out powerState))
            {
                PowerState = powerState;
            }
            Tags = obj.propSet.FirstOrDefault(x => x.name == "tag")?.val as Tag[];
        }

        /// <summary>
        /// Shared by all levels of the recursive walk, so a match deep in the tree stops the search
        /// in every caller above it.
        /// </summary>
        bool foundIt;
        public VirtualMachinePowerState? PowerState { get; }
        public VirtualMachineSnapshotInfo SnapshotInfo { get; }
        public GuestInfo GuestInfo { get; }
        public IEnumerable<GuestDiskInfo> GuestDisks { get; }
        public VirtualMachineConfigSummary ConfigSummary { get; }
        public VirtualMachineConfigInfo ConfigInfo { get; }
        public VirtualMachineCapability Capability { get; }
        public IEnumerable<VirtualMachineUsageOnDatastore> UsageOnDataStore { get; }
        public ResourceConfigSpec ResourceConfig { get; }
        public VirtualMachineRuntimeInfo Runtime { get; }
        public VirtualMachineSummary Summary { get; }
        public ManagedObjectReference Host { get; }

        public string ParentFolderVmPath { get; set; }

        public string ParentFolderHostPath { get; set; }

        private IEnumerable<VmCustomField> _customFields;
        public IEnumerable<VmCustomField> CustomFields
        {
            get
            {
                // GetCustomFields never returns null, so the list is built once per object.
                if (_customFields == null) _customFields = GetCustomFields();
                return _customFields;
            }
        }

        public IEnumerable<Tag> Tags { get; set; }

        /// <summary>
        /// Null means no match has been counted yet, and the property then reports 0.
        /// </summary>
        private int? _runningSnapshotCount;

        public int RunningSnapshotCount
        {
            get
            {
                // When no snapshot matches, the field stays null, so every later read walks the
                // tree again and still returns 0.
                if (!_runningSnapshotCount.HasValue && SnapshotInfo?.rootSnapshotList != null)
                    CountSnapshotsTillCurrent(SnapshotInfo.rootSnapshotList, SnapshotInfo.currentSnapshot);
                return _runningSnapshotCount ?? 0;
            }
        }

        /// <summary>
        /// Walks the snapshot tree level by level, adding one for each matching snapshot at the
        /// current level and, until a match is found, descends into the children of each snapshot,
        /// adding one for each snapshot the match was found below.
        /// </summary>
        private void CountSnapshotsTillCurrent(IEnumerable<VirtualMachineSnapshotTree> input,
                                               ManagedObjectReference currentSnapshot)
        {
            List<VirtualMachineSnapshotTree> snapList = null;

            foreach (var snapshot in input)
            {
                // Snapshots are matched by the Value of their reference only.
                if (snapshot.snapshot.Value == currentSnapshot.Value)
                {
                    _runningSnapshotCount = (_runningSnapshotCount ?? 0) + 1;
                    foundIt = true;
                }
            }

            // Once foundIt is set, deeper levels and later siblings are no longer descended into.
            // A snapshot with children counts only when the match lies below it.
            if (!foundIt)
            {
                // Example: root A has child B, and B has child C, which is current. Neither A nor
                // B matches, so the walk goes down to C, which counts 1. Returning through B adds
                // 1 and through A adds 1, giving 3.
                foreach (var t in input)
                {
                    if (t.childSnapshotList != null)
                    {
                        if (!foundIt)
                        {
                            snapList = t.childSnapshotList.ToList();
                            CountSnapshotsTillCurrent(snapList, currentSnapshot);
                            if (foundIt) _runningSnapshotCount = (_runningSnapshotCount ?? 0) + 1;
                        }
                    }
                }
            }
        }
        private IEnumerable<VmCustomField> GetCustomFields()
        {

            List<VmCustomField> retVal = new List<VmCustomField>();
            // Either list is null when its entry is missing or holds another type.
            List<CustomFieldDef> def = GetCustomFieldDef()?.ToList();
            List<CustomFieldValue> values = GetCustomFieldValue()?.ToList();
            if (def != null)
            {
                foreach (CustomFieldDef item in def)
                {
                    // Each definition yields exactly one entry, carrying its name and key.
                    VmCustomField valuePair = new VmCustomField { nameField = item.name, keyDef = item.key };
                    // When the object has no customValue property, every definition is listed
                    // without a value.
                    if (values != null)
                    {
                        // Only a CustomFieldStringValue with the same key sets the value. A
                        // missing key or another value type leaves valueField unset.
                        if (values.FirstOrDefault(x => x.key == item.key) is CustomFieldStringValue stringValue)
                            valuePair.valueField = stringValue.value;
                    }
                    retVal.Add(valuePair);
                }

                return retVal.AsEnumerable();
            }

            // Reached with an empty list when there are no definitions, so callers get an empty
            // sequence rather than null.
            return retVal;
        }

        private CustomFieldDef[] GetCustomFieldDef()
        {
            // A null propSet gives null here instead of throwing, which GetCustomFields treats as
            // no definitions.
            if (_objectContent.propSet == null)
                return null;

            CustomFieldDef[] retVal = null;

            var prop = _objectContent.propSet.FirstOrDefault(x => x.name == "availableField");
            if (prop != null)
            {
                if (prop.val is CustomFieldDef[])
                    retVal = (CustomFieldDef[])prop.val;
            }

            return retVal;
        }

        private CustomFieldValue[] GetCustomFieldValue()
        {
            if (_objectContent.propSet == null)
                return null;

            CustomFieldValue[] retVal = null;

            var prop = _objectContent.propSet.FirstOrDefault(x => x.name == "customValue");
            if (prop != null)
            {
                // A customValue entry of any other type is treated as absent.
                if (prop.val is CustomFieldValue[])
                    retVal = (CustomFieldValue[])prop.val;
            }
            return retVal;
        }
    }
}
