using System.Collections.Generic;
using System.IO;
using LicenceKeyLib;
using Xunit;

namespace LicenceKeyLib.Tests
{
    public class LicenceKeyTests
    {
        private const string Company = "Hotel Test";

        private static LicenceKey.BaseLicenceFields Fields(LicenceKey.BaseLicenceType type, LicenceKey.Country region, int channel, int networkId, LicenceKey.MaxEpops maxEpops)
        {
            var fields = new LicenceKey.BaseLicenceFields();
            fields.baseLicenceType = type;
            fields.region = region;
            fields.channel = channel;
            fields.networkId = networkId;
            fields.maxEpops = maxEpops;
            return fields;
        }

        private static string BaseKey(LicenceKey.BaseLicenceFields fields)
        {
            return new LicenceKey().EncodeBaseLicence(Company, fields).key;
        }

        [Fact]
        public void BaseKeyDecodesForItsCompanyWithAllFields()
        {
            var key = new LicenceKey().EncodeBaseLicence(Company, Fields(LicenceKey.BaseLicenceType.Standard, LicenceKey.Country.EU, 3, 42, LicenceKey.MaxEpops.MaxEpops1000));
            Assert.Equal(LicenceKey.LicenceState.Success, key.state);
            Assert.StartsWith("BASES-", key.key);

            var decoder = new LicenceKey();
            Assert.Equal(LicenceKey.LicenceState.DecodeSuccess, decoder.Decode(key.key, Company));
            Assert.Equal(LicenceKey.BaseLicenceType.Standard, decoder.BaseType);
            Assert.Equal(3, decoder.Channel);
            Assert.Equal(42, decoder.NetworkID);
            Assert.Equal(LicenceKey.Country.EU, decoder.Region);
            Assert.Equal(1000, decoder.MaxEpopsSupported);
            Assert.Equal(3, decoder.NumPagesSupported);
            Assert.False(decoder.AntennaDiversity);
        }

        [Fact]
        public void UsRegionAndEnterpriseTypeSurviveTheRoundTrip()
        {
            var decoder = new LicenceKey();
            Assert.Equal(LicenceKey.LicenceState.DecodeSuccess, decoder.Decode(BaseKey(Fields(LicenceKey.BaseLicenceType.Enterprise, LicenceKey.Country.US, 40, 7, LicenceKey.MaxEpops.Unlimited)), Company));
            Assert.Equal(LicenceKey.BaseLicenceType.Enterprise, decoder.BaseType);
            Assert.Equal(LicenceKey.Country.US, decoder.Region);
            Assert.Equal(40, decoder.Channel);
        }

        [Fact]
        public void KeyListWithVapKeysAddsPagesAndAntennaDiversity()
        {
            var encoder = new LicenceKey();
            var list = new List<LicenceKey.Licence>
            {
                new LicenceKey.Licence(Company, BaseKey(Fields(LicenceKey.BaseLicenceType.Trial, LicenceKey.Country.EU, 0, 0, LicenceKey.MaxEpops.MaxEpops10))),
                new LicenceKey.Licence(Company, encoder.EncodeVAP(Company, LicenceKey.VAPType.MaxPages6).key),
                new LicenceKey.Licence(Company, encoder.EncodeVAP(Company, LicenceKey.VAPType.EnableAntennaDiversity).key)
            };

            var decoder = new LicenceKey();
            Assert.Equal(LicenceKey.LicenceState.DecodeSuccess, decoder.Decode(list));
            Assert.Equal(6, decoder.NumPagesSupported);
            Assert.True(decoder.AntennaDiversity);
            Assert.Equal(10, decoder.MaxEpopsSupported);
            Assert.Equal(3, decoder.Keys.Count);
        }

        [Fact]
        public void LicenceFileWrittenByEncoderDecodes()
        {
            var encoder = new LicenceKey();
            encoder.EncodeBaseLicence(Company, Fields(LicenceKey.BaseLicenceType.Volume, LicenceKey.Country.EU, 2, 9, LicenceKey.MaxEpops.MaxEpops100));
            encoder.EncodeVAP(Company, LicenceKey.VAPType.MaxPages6);
            string file = Path.GetTempFileName();
            try
            {
                Assert.True(encoder.CreateLicenceFile(Company, file));
                var decoder = new LicenceKey();
                Assert.Equal(LicenceKey.LicenceState.DecodeSuccess, decoder.Decode(file));
                Assert.Equal(LicenceKey.BaseLicenceType.Volume, decoder.BaseType);
                Assert.Equal(6, decoder.NumPagesSupported);
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void WrongLengthAndWrongCompanyFailToDecode()
        {
            var decoder = new LicenceKey();
            Assert.Equal(LicenceKey.LicenceState.DecodeFailed, decoder.Decode("BASES-12345-12345", Company));
            Assert.Equal(LicenceKey.LicenceState.DecodeFailed, decoder.Decode(BaseKey(Fields(LicenceKey.BaseLicenceType.Standard, LicenceKey.Country.EU, 3, 42, LicenceKey.MaxEpops.MaxEpops100)), "Other Company"));
            Assert.Equal(LicenceKey.LicenceState.InvalidPath, decoder.Decode(Path.Combine(Path.GetTempPath(), "no-such-licence.txt")));
        }

        [Fact]
        public void KeyFromAnotherCompanyInAListIsMarkedAsMismatch()
        {
            var list = new List<LicenceKey.Licence>
            {
                new LicenceKey.Licence(Company, BaseKey(Fields(LicenceKey.BaseLicenceType.Standard, LicenceKey.Country.EU, 3, 42, LicenceKey.MaxEpops.MaxEpops100))),
                new LicenceKey.Licence("Other Company", new LicenceKey().EncodeVAP("Other Company", LicenceKey.VAPType.MaxPages6).key)
            };

            var decoder = new LicenceKey();
            Assert.Equal(LicenceKey.LicenceState.DecodePartialSuccess, decoder.Decode(list));
            Assert.Equal(LicenceKey.LicenceState.DecodeFailedCompanyNameMismatch, decoder.Keys[1].state);
            Assert.Equal(LicenceKey.LicenceType.VAP, decoder.Keys[1].type);
            Assert.Equal(3, decoder.NumPagesSupported);
        }

        [Fact]
        public void ListWhoseFirstRowIsNotABaseKeyFails()
        {
            var list = new List<LicenceKey.Licence> { new LicenceKey.Licence(Company, new LicenceKey().EncodeVAP(Company, LicenceKey.VAPType.MaxPages6).key) };
            Assert.Equal(LicenceKey.LicenceState.DecodeFailed, new LicenceKey().Decode(list));
            Assert.Equal(LicenceKey.LicenceState.DecodeFailed, new LicenceKey().Decode(new List<LicenceKey.Licence>()));
        }

        [Fact]
        public void ChannelsReservedForConfigurationAreRefused()
        {
            var encoder = new LicenceKey();
            Assert.Equal(LicenceKey.LicenceState.InvalidFields, encoder.EncodeBaseLicence(Company, Fields(LicenceKey.BaseLicenceType.Standard, LicenceKey.Country.EU, 5, 1, LicenceKey.MaxEpops.MaxEpops100)).state);
            Assert.Equal(LicenceKey.LicenceState.InvalidFields, encoder.EncodeBaseLicence(Company, Fields(LicenceKey.BaseLicenceType.Standard, LicenceKey.Country.US, 26, 1, LicenceKey.MaxEpops.MaxEpops100)).state);
            Assert.Equal(LicenceKey.LicenceState.InvalidFields, encoder.EncodeBaseLicence(Company, Fields(LicenceKey.BaseLicenceType.Standard, LicenceKey.Country.EU, 3, 256, LicenceKey.MaxEpops.MaxEpops100)).state);
            Assert.Empty(encoder.Keys);
        }
    }
}
