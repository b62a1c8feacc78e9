/*
 * TripleDES text encryption in ECB mode with PKCS7 padding and Base64 output, which LicenseHelper
 * uses to decrypt license keys. Two key derivations exist, both hashing the UTF-8 bytes of _key:
 * an MD5 hash used whole and a SHA-1 hash cut to 16 bytes. Decrypt tries the MD5-derived key first
 * and moves to the SHA-1 one only when the first attempt yields an empty string; Encrypt likewise
 * prefers the MD5 path.
 */
using System;
using System.Security;
using System.Security.Cryptography;
using System.Text;

namespace EvteTo.MP.RestBase.Shared.Security
{
    public static class SecurityHelper
    {
        /// <summary>
        /// Secret from which both TripleDES keys are derived; text encrypted here only decrypts
        /// with the same value.
        /// </summary>
        private static string _key = "<license-encryption-key>";
        public static string Encrypt(string str)
        {
            return EncryptInternal(str);
        }
        public static string Decrypt(string str)
        {
            return DecryptInternal(str);
        }

        internal static string DecryptInternal(string str)
        {
            string result = string.Empty;
            result = NonFipsDecrypt(str);
            // An empty result covers both a failed decryption, which the catch turns into an empty
            // string, and a key that decrypts to empty text.
            if (string.IsNullOrEmpty(result))
                result = FipsDecrypt(str);

            return result;
        }

        internal static string EncryptInternal(string str)
        {
            string result = string.Empty;
            result = NonFipsEncrypt(str);
            if (string.IsNullOrEmpty(result))
                result = FipsEncrypt(str);
            return result;
        }

        internal static string NonFipsEncrypt(string str)
        {
            var md5 = new MD5CryptoServiceProvider();
            // MD5 yields 16 bytes, a valid two-key TripleDES key length.
            byte[] key = md5.ComputeHash(Encoding.UTF8.GetBytes(_key));


            byte[] data = Encoding.UTF8.GetBytes(str);


            var des = new TripleDESCryptoServiceProvider() { Key = key, Mode = CipherMode.ECB, Padding = PaddingMode.PKCS7 };
            ICryptoTransform encryptor = des.CreateEncryptor();
            byte[] cipher = encryptor.TransformFinalBlock(data, 0, data.Length);
            md5.Clear();
            des.Clear();
            // Base64 keeps the ciphertext storable as text; decryption reverses it with
            // Convert.FromBase64String.
            return Convert.ToBase64String(cipher, 0, cipher.Length);
        }

        internal static string FipsEncrypt(string str)
        {
            var sha1 = new SHA1CryptoServiceProvider();
            byte[] key = sha1.ComputeHash(Encoding.UTF8.GetBytes(_key));

            byte[] key128 = new byte[16];
            // SHA-1 yields 20 bytes, which TripleDES does not accept as a key length, so only the
            // first 16 are kept.
            Buffer.BlockCopy(key, 0, key128, 0, 16);

            byte[] data = Encoding.UTF8.GetBytes(str);
            var des = new TripleDESCryptoServiceProvider() { Key = key128, Mode = CipherMode.ECB, Padding = PaddingMode.PKCS7 };

            ICryptoTransform encryptor = des.CreateEncryptor();
            byte[] cipher = encryptor.TransformFinalBlock(data, 0, data.Length);
            sha1.Clear();
            des.Clear();
            return Convert.ToBase64String(cipher, 0, cipher.Length);
        }

        internal static string NonFipsDecrypt(string str)
        {
            try
            {
                var md5 = new MD5CryptoServiceProvider();
                byte[] key = md5.ComputeHash(Encoding.UTF8.GetBytes(_key));

                // Invalid Base64, or padding that does not check out under this key, throws here
                // or in TransformFinalBlock, and the catch turns that into an empty string.
                byte[] data = Convert.FromBase64String(str);

                var des = new TripleDESCryptoServiceProvider()
                {
                    Key = key,
                    Mode = CipherMode.ECB,
                    Padding = PaddingMode.PKCS7
                };
                ICryptoTransform decryptor = des.CreateDecryptor();
                byte[] cipher = new byte[0];
                cipher = decryptor.TransformFinalBlock(data, 0, data.Length);
                md5.Clear();
                des.Clear();

                return Encoding.UTF8.GetString(cipher);
            }
            catch 
            {
                return string.Empty;
            }
        }

        internal static string FipsDecrypt(string str)
        {
            try
            {
                var sha1 = new SHA1CryptoServiceProvider();
                byte[] key = sha1.ComputeHash(Encoding.UTF8.GetBytes(_key));

                byte[] key128 = new byte[16];
                Buffer.BlockCopy(key, 0, key128, 0, 16);

                byte[] data = Convert.FromBase64String(str);


                var des = new TripleDESCryptoServiceProvider() { Key = key128, Mode = CipherMode.ECB, Padding = PaddingMode.PKCS7 };
                ICryptoTransform decryptor = des.CreateDecryptor();
                decryptor.TransformFinalBlock(data, 0, data.Length);
                byte[] cipher = new byte[0];
                cipher = decryptor.TransformFinalBlock(data, 0, data.Length);
                sha1.Clear();
                des.Clear();

                return Encoding.UTF8.GetString(cipher);
            }
            catch
            {
                return string.Empty;
            }
        }
    }
}
