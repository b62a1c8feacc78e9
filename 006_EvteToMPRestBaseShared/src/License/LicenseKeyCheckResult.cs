/*
 * Carries the outcome of a license check: the parsed key fields, whether the key passed, and a
 * message naming the first failed check.
 */
using System;

namespace EvteTo.MP.RestBase.Shared.License
{

    public class LicenseKeyCheckResult : IEquatable<LicenseKeyCheckResult>
    {
        public string Key { get; set; }

        public bool IsValid { get; set; }

        public string Message { get; set; }

        public string ManagementGroup { get; set; }

        public DateTime? ValidTill { get; set; }

        public string ProductName { get; set; }

        public int LicenseCount { get; set; }

        public string CustomerId { get; set; }

        /// <summary>
        /// Recomputed from the local clock on every read; null when ValidTill is unset and negative
        /// once the expiry has passed.
        /// </summary>
        public TimeSpan? TimeBeforeExpiration
        {
            get
            {
                if (ValidTill == null)
                    return null;
                else
                   return ValidTill - DateTime.Now;
            }
        }

        public bool Equals(LicenseKeyCheckResult other)
        {
            if (other == null)
                return false;
            // Only the key, expiry, customer id and validity are compared; message, group, product
            // and count are ignored.
            return Key == other.Key && ValidTill == other.ValidTill && CustomerId == other.CustomerId && IsValid == other.IsValid;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
