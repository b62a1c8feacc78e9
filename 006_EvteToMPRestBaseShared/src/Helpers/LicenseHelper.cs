/*
 * Validates a license key. It decrypts the key with SecurityHelper.Decrypt and splits the text on
 * ';'. It then reads the management group from field 0, the expiry from field 2, the product name
 * from 3, the license count from 4 and the customer id from 5. Checks run in a fixed order; the
 * first failure sets Message and returns with IsValid false, keeping the fields already parsed.
 */
using System;
using EvteTo.MP.RestBase.Shared.License;
using EvteTo.MP.RestBase.Shared.Security;

namespace EvteTo.MP.RestBase.Shared.Helpers
{
    public static class LicenseHelper
    {
        public static LicenseKeyCheckResult CheckLicense(string key, string logicalGroup, string productName, int licenseUsed)
        {
            LicenseKeyCheckResult result = new LicenseKeyCheckResult();
            if (string.IsNullOrEmpty(key))
            {
                result.Message = "No key found";
                return result;
            }

            if (string.IsNullOrEmpty(logicalGroup))
            {
                result.Message = "No management group found";
                return result;
            }
            // Any exception is reported as an invalid key. A failed decryption gives an empty
            // string, which splits into one field, so reading field 2 throws and lands in the
            // catch.
            try
            {
                var decString = SecurityHelper.Decrypt(key);
                var keyData = decString.Split(';');
                result.ManagementGroup = keyData[0];
                result.Key = key;
                result.ValidTill = DateTime.Parse(keyData[2]);
                result.ProductName = keyData[3];
                result.LicenseCount = int.Parse(keyData[4]);
                result.CustomerId = keyData[5];

                if (result.ManagementGroup != logicalGroup)
                {
                    result.Message = "Management group missmatch";
                    return result;
                }
                // TimeBeforeExpiration is ValidTill minus the local current time, so zero or
                // negative means expired.
                if (!(result.TimeBeforeExpiration.Value.Ticks > 0))
                {
                    result.Message = "License expired";
                    return result;
                }
                // Reaching the limit is allowed: 10 licenses with 10 used passes, while 11 used
                // fails.
                if (result.LicenseCount < licenseUsed)
                {
                    result.Message = "Max license count exceeded";
                    return result;
                }
                if (result.ProductName != productName)
                {
                    result.Message = "Product name missmatch";
                    return result;
                }
                result.IsValid = true;
                return result;

            }
            catch (Exception)
            {
                result.Message = "Invalid license key";
                return result;
            }
        }
    }
}
