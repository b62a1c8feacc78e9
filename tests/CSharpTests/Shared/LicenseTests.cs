/*
 * Checks the licence check's refusal messages and the round trip of SecurityHelper encryption.
 */
using EvteTo.MP.RestBase.Shared.Helpers;
using EvteTo.MP.RestBase.Shared.Security;
using Xunit;

namespace EvteTo.Tests.Shared
{
    public class LicenseTests
    {
        [Fact]
        public void The_licence_check_refuses_a_missing_or_invalid_key()
        {
            // An empty key and a null management group each get their own message.
            Assert.Equal("No key found", LicenseHelper.CheckLicense("", "TestGroup", "EvteTo", 1).Message);
            Assert.Equal("No management group found", LicenseHelper.CheckLicense("some-key", null, "EvteTo", 1).Message);
            // A key that is well formed but not a licence is refused with IsValid false.
            var invalid = LicenseHelper.CheckLicense("bm90IGEga2V5", "TestGroup", "EvteTo", 1);
            Assert.False(invalid.IsValid);
            Assert.Equal("Invalid license key", invalid.Message);
        }

        [Fact]
        public void Ordinary_text_round_trips_through_encryption()
        {
            string cipher = SecurityHelper.Encrypt("hello, world");
            Assert.NotEqual("hello, world", cipher);
            Assert.Equal("hello, world", SecurityHelper.Decrypt(cipher));
            // Input that is not base64 decrypts to an empty string instead of throwing.
            Assert.Equal(string.Empty, SecurityHelper.Decrypt("not base64!"));
        }
    }
}
