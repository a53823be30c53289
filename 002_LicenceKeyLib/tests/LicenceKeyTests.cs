using System.IO;
using LicenceKeyLib;
using Xunit;

namespace LicenceKeyLib.Tests
{
    public class LicenceKeyTests
    {
        private static LicenceKey.BaseLicenceFields StandardEu()
        {
            var fields = new LicenceKey.BaseLicenceFields();
            fields.baseLicenceType = LicenceKey.BaseLicenceType.Standard;
            fields.channel = 3;
            fields.networkId = 42;
            fields.region = LicenceKey.Country.EU;
            fields.maxEpops = (LicenceKey.MaxEpops)0;
            return fields;
        }

        [Fact]
        public void EncodedBaseKeyDecodesForItsCompany()
        {
            var key = new LicenceKey().EncodeBaseLicence("Hotel Test", StandardEu());
            Assert.Equal(LicenceKey.LicenceState.Success, key.state);

            var decoder = new LicenceKey();
            Assert.Equal(LicenceKey.LicenceState.DecodeSuccess, decoder.Decode(key.key, "Hotel Test"));
            Assert.Equal(LicenceKey.BaseLicenceType.Standard, decoder.BaseType);
            Assert.Equal(3, decoder.Channel);
            Assert.Equal(42, decoder.NetworkID);
            Assert.Equal(LicenceKey.Country.EU, decoder.Region);
        }
    }
}
