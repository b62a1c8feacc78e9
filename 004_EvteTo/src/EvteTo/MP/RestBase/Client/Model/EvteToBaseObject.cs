/*
 * Wraps one retrieved managed object and reads its reference and a few named entries from its
 * propSet. DisplayName, OverallStatus and Parent look their entry up on first read and cache the
 * result for later reads.
 */
using System;
using System.Linq;
using VimApi_51;

namespace EvteTo.MP.RestBase.Client.Model
{
    public class EvteToBaseObject
    {
        /// <summary>
        /// Protected so that subclasses can read further entries from the same propSet.
        /// </summary>
        protected ObjectContent _objectContent;
        private string _displayName;
        private string _overallStatus;
        private ManagedObjectReference _parent;

        public EvteToBaseObject(ObjectContent objectContent)
        {
            // Only the wrapper is checked here, so obj and propSet can still be null.
            _objectContent = objectContent ?? throw new ArgumentNullException(nameof(objectContent));
        }

        public string ObjectValue
        {
            get
            {
                return _objectContent.obj.Value;
            }
        }

        public string ObjectType
        {
            get
            {
                return _objectContent.obj.type;
            }
        }

        public ManagedObjectReference ManagedObjectReference
        {
            get
            {
                return _objectContent.obj;
            }
        }

        public string DisplayName
        {
            get
            {
                // Only a non-empty result is cached, so a missing or empty "name" entry is
                // searched for again on every read.
                if (string.IsNullOrEmpty(_displayName))
                    _displayName = _objectContent.propSet.FirstOrDefault(x => x.name == "name")?.val?.ToString();
                return _displayName;
            }
        }

        public string OverallStatus
        {
            get
            {
                if (string.IsNullOrEmpty(_overallStatus))
                    _overallStatus = _objectContent.propSet.FirstOrDefault(x => x.name == "overallStatus")?.val
                        ?.ToString();
                return _overallStatus;
            }
        }

        public ManagedObjectReference Parent
        {
            get
            {
                // A missing entry, or one whose value is not a ManagedObjectReference, gives null,
                // and the lookup runs again on the next read.
                if (_parent == null)
                    _parent = _objectContent.propSet.FirstOrDefault(x => x.name == "parent")?.val as ManagedObjectReference;
                return _parent;
            }
        }
    }
}
