/*
 * Creates and checks licence keys. A licence's settings are packed into one 16-byte block,
 * encrypted with AES-128 in ECB mode under a key derived from an MD5 hash of the normalized
 * company name, and written as 25 base-36 digits after a five-character prefix. Encoding builds
 * the block, encrypts it, converts the hex to base 36 with Convert, and retries until 25 digits
 * come out. Decoding strips the prefix and hyphens, converts back to 32 hex digits, decrypts, and
 * accepts the block only if two of its bytes match the company-name hash. Decoded base keys
 * overwrite baseFields and VAP keys raise vapFeatures, so the public properties show the combined
 * result of every Decode call on one instance. Each decode attempt and each successful encode is
 * appended to _keys, which CreateLicenceFile writes as company,key lines that the file Decode
 * overload reads back, base key first.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Security.Cryptography;
using System.IO;

namespace LicenceKeyLib
{
    public class LicenceKey
    {
        /// <summary>
        /// Page count reported until a decoded VAP key of type MaxPages6 raises it to 6.
        /// </summary>
        private const int DEFAULT_NUM_SUPPORTED_PAGES = 3;
        private const string BASE_PREFIX = "BASE";
        private const string VAP_PREFIX = "VAP";

        /// <summary>
        /// A bare key is 25 base-36 digits. Adding the five-character prefix gives 30, and the
        /// hyphenated form adds five hyphens for 35, as EncodeBaseLicence and EncodeVAP produce.
        /// </summary>
        private const int OLD_STYLE_LICENCE_LEN = 25;
        private const int NEW_STYLE_LICENCE_LEN = 30;
        private const int LICENCE_LEN_WITH_HYPEN = 35;

        /// <summary>
        /// Valid channel ranges per region. Bits 0 to 5 of the channel byte hold the channel, which
        /// is enough for the US maximum of 61.
        /// </summary>
        private const int CONST_MIN_EU_CHANNEL = 1;
        private const int CONST_MAX_EU_CHANNEL = 10;
        private const int CONST_MAX_US_CHANNEL = 61;
        private const int CONST_MIN_US_CHANNEL = 11;

        private const int CONST_MAX_NETWORK_CHANNEL = 255;
        private const int CONST_MIN_NETWORK_CHANNEL = 1;

        /// <summary>
        /// Zero is accepted as a channel or network ID in addition to the ranges.
        /// </summary>
        private const int CONST_RANDOM = 0;

        // Forbidden US channels
        private const int CONST_INVALID_US_CHANNEL_1 = 26;
        private const int CONST_INVALID_US_CHANNEL_2 = 52;

        /// <summary>
        /// Both configuration channels are rejected by validation. CONST_US_CONFIG_CHANNEL also
        /// serves as the target base 36 in the encoders.
        /// </summary>
        private const int CONST_US_CONFIG_CHANNEL = 36;
        private const int CONST_EU_CONFIG_CHANNEL = 5;

        /// <summary>
        /// Returns the live list, so callers see, and can alter, every entry that Decode and the
        /// encoders append.
        /// </summary>
        public List<KeyState> Keys
        {
            get { return _keys; }
        }

        public int NumPagesSupported
        {
            get { return vapFeatures.numPagesSupported; }
        }

        public bool AntennaDiversity
        {
            get { return vapFeatures.antennaDiversity; }
        }

        public int Channel
        {
            get { return baseFields.channel; }
        }

        public int NetworkID
        {
            get { return baseFields.networkId; }
        }

        public Country Region
        {
            get { return baseFields.region; }
        }

        public BaseLicenceType BaseType
        {
            get { return baseFields.baseLicenceType; }
        }

        /// <summary>
        /// The cast yields the enum's numeric value, for example 100 for the default MaxEpops100
        /// and 0 for Unlimited.
        /// </summary>
        public int MaxEpopsSupported
        {
            get { return (int)baseFields.maxEpops; }
        }

        /* 
         * Error Code 
         * ----------
         * -4: decode failed due to company name mismatch
         * -3: incorrect licence fields combination
         * -2: licence file could not be found
         * -1: failed to decode
         *  0: undefined
         *  1: at least one, but not all keys succeeded to decode
         *  2: decode success
         *  3: success
         * */
        public enum LicenceState
        {
            /// <summary>
            /// Later members take implicit values counting up from -4, so their order fixes the
            /// numeric codes listed above.
            /// </summary>
            DecodeFailedCompanyNameMismatch = -4,
            InvalidFields,
            InvalidPath,
            DecodeFailed,
            Undecoded,
            DecodePartialSuccess,
            DecodeSuccess,
            Success
        }

        public enum LicenceType
        {
            Undefined,
            Base,
            VAP
        }

        public enum BaseLicenceType
        {
            Trial,
            Standard,
            Enterprise,
            NAorKorea,
            Volume = 4
        }

        public enum Country
        {
            EU,
            US
        }

        public enum VAPType
        {
            Unknown,
            MaxPages6,
            EnableAntennaDiversity
        }

        /// <summary>
        /// Mixed into the AES key by GenerateHashKey. Encoding and decoding must use the same
        /// bytes, or no key decodes.
        /// </summary>
        private byte[] CONST_PRIVATEKEY = new byte[] { 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00 };
        /// <summary>
        /// Assigned to the cipher, but ECB mode does not use an IV, so it has no effect on the
        /// output.
        /// </summary>
        private byte[] CONST_IV = new byte[] { 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00 };

        private List<KeyState> _keys = new List<KeyState>();

        /// <summary>
        /// Shared state written by the decode paths and read by the public properties. It is not
        /// reset between Decode calls.
        /// </summary>
        private VAPFeatures vapFeatures = new VAPFeatures();
        private BaseLicenceFields baseFields = new BaseLicenceFields();
        
        /// <summary>
        /// Defaults hold until a key decodes: EU region, Trial, 100 EPOPs, three pages and no
        /// antenna diversity.
        /// </summary>
        public LicenceKey()
	    {
            vapFeatures.antennaDiversity = false;
            vapFeatures.numPagesSupported = DEFAULT_NUM_SUPPORTED_PAGES;

            baseFields.region = Country.EU;
            baseFields.baseLicenceType = BaseLicenceType.Trial;
            baseFields.maxEpops = MaxEpops.MaxEpops100;
	    }

        /// <summary>
        /// Classifies a key by length and prefix and, through ref, strips it down to its 25 digits.
        /// A 25-character key with neither prefix counts as Base. A 30- or 35-character key without
        /// a prefix is stripped but stays Undefined.
        /// </summary>
        private LicenceType ValidateLicenceKey(ref string key)
        {
            LicenceType keyType = LicenceType.Undefined;

            if (key.Length == OLD_STYLE_LICENCE_LEN || key.Length == NEW_STYLE_LICENCE_LEN || key.Length == LICENCE_LEN_WITH_HYPEN)
            {
                if (key.StartsWith(BASE_PREFIX))
                {
                    keyType = LicenceType.Base;
                }
                else if (key.StartsWith(VAP_PREFIX))
                {
                    keyType = LicenceType.VAP;
                }
                else if (key.Length == OLD_STYLE_LICENCE_LEN)
                {
                    keyType = LicenceType.Base;
                }
                // Removing the hyphens must come first, so that a 35-character key drops to 30 and
                // the next check then removes its five-character prefix. For example, "VAPMP-"
                // plus five groups of five becomes the 25 digits alone.
                if (key.Length == LICENCE_LEN_WITH_HYPEN)
                {
                    key = key.Replace("-", "");
                }
                if (key.Length == NEW_STYLE_LICENCE_LEN)
                {
                    key = key.Remove(0, 5);
                }
            }
            else
            {
                return LicenceType.Undefined;
            }
            return keyType;
        }

        /// <summary>
        /// Decrypts exactly as EncryptLicence encrypts. With no padding, the input length must be a
        /// multiple of the 16-byte block, and here it is one block.
        /// </summary>
        private byte[] DecryptLicence(byte[] cipherText, byte[] key, byte[] IV)
        {
            RijndaelManaged myRijndael = new RijndaelManaged();
            myRijndael.Mode = CipherMode.ECB;
            myRijndael.Padding = PaddingMode.None;

            myRijndael.Key = key;
            myRijndael.IV = IV;

            ICryptoTransform decryptor = myRijndael.CreateDecryptor();

            byte[] plainText = decryptor.TransformFinalBlock(cipherText, 0, cipherText.Length);

            return plainText;
        }

        /// <summary>
        /// Base block layout: byte 0 high nibble is the licence type, byte 1 the network ID, byte 2
        /// the channel plus region bit, byte 3 bit 0 the secondary-channel flag, bytes 4 and 5 the
        /// company-name hash, and byte 6 the EPOP code.
        /// </summary>
        private bool GetValuesFromDecodedBaseLicenceKey(byte[] decodedLicenceKey, string companyName)
        {
            byte[] HashedCompanyName = ConvertCompanyNameToHash(companyName);

            // The AES key comes from the company name too, so a wrong name yields scrambled
            // plaintext that this two-byte check rejects.
            if (decodedLicenceKey[4] != HashedCompanyName[0] || decodedLicenceKey[5] != HashedCompanyName[1])
            {
                return false;
            }
            else
            {
                // Only the high nibble carries the type. A nibble with no case leaves
                // baseLicenceType as it was.
                switch (decodedLicenceKey[0] & 0xF0)
                {
                    case 0x00:
                        {
                            baseFields.baseLicenceType = BaseLicenceType.Trial;
                            break;
                        }
                    case 0x20:
                        {
                            baseFields.baseLicenceType = BaseLicenceType.Standard;
                            break;
                        }
                    case 0x40:
                        {
                            baseFields.baseLicenceType = BaseLicenceType.Enterprise;
                            break;
                        }
                    case 0x80:
                        {
                            baseFields.baseLicenceType = BaseLicenceType.Volume;
                            break;
                        }
                }

                // For example, US channel 12 is encoded as 12 + 0x40 = 0x4C. Here 0x4C & 0x3F
                // gives 12, and 0x4C & 0x40 gives 0x40, so the region is US.
                int licencedChannel = (int)decodedLicenceKey[2] & 0x3F;
                baseFields.channel = licencedChannel;

                int region = (int)decodedLicenceKey[2] & 0x40;

                if (region == 0x40)
                {
                    baseFields.region = Country.US;
                }
                else
                {
                    baseFields.region = Country.EU;
                }

                baseFields.networkId = System.Convert.ToInt32(decodedLicenceKey[1]);
                baseFields.enableSecondaryChannel = System.Convert.ToBoolean(decodedLicenceKey[3] & 0x01);

                // Byte 6 holds a code from 0 to 5 rather than the MaxEpops value itself. Any other
                // code leaves maxEpops unchanged.
                switch (decodedLicenceKey[6])
                {
                    case 0:
                        {
                            baseFields.maxEpops = MaxEpops.Unlimited;
                            break;
                        }
                    case 1:
                        {
                            baseFields.maxEpops = MaxEpops.MaxEpops10;
                            break;
                        }
                    case 2:
                        {
                            baseFields.maxEpops = MaxEpops.MaxEpops100;
                            break;
                        }
                    case 3:
                        {
                            baseFields.maxEpops = MaxEpops.MaxEpops1000;
                            break;
                        }
                    case 4:
                        {
                            baseFields.maxEpops = MaxEpops.MaxEpops10000;
                            break;
                        }
                    case 5:
                        {
                            baseFields.maxEpops = MaxEpops.MaxEpops100000;
                            break;
                        }
                }
                return true;
            }
        }

        /// <summary>
        /// VAP block layout: byte 1 selects the feature, and bytes 9 and 10 hold the company-name
        /// hash. Features only accumulate, so decoding both VAP types enables both.
        /// </summary>
        private bool DecodeVAPLicence(string companyName, byte[] decodedLicenceKey, out VAPType vapType)
        {
            byte[] HashedCompanyName = ConvertCompanyNameToHash(companyName);

            vapType = VAPType.Unknown;

            if (decodedLicenceKey[9] != HashedCompanyName[0] || decodedLicenceKey[10] != HashedCompanyName[1])
            {
                return false;
            }
            else
            {
                switch (decodedLicenceKey[1])
                {
                    case 1:
                        {
                            vapFeatures.numPagesSupported = 6;
                            vapType = VAPType.MaxPages6;
                            break;
                        }
                    case 2:
                        {
                            vapFeatures.antennaDiversity = true;
                            vapType = VAPType.EnableAntennaDiversity;
                            break;
                        }
                }

                return true;
            }
        }

        /// <summary>
        /// Undefined keys never reach here, so every non-Base type is treated as VAP.
        /// </summary>
        private bool GetValuesDecodedLicence(LicenceType type, byte[] decrypted, string companyName, out VAPType vapType)
        {
            vapType = VAPType.Unknown;
            switch (type)
            {
                case LicenceType.Base:
                    return GetValuesFromDecodedBaseLicenceKey(decrypted, companyName);
                default:
                    return DecodeVAPLicence(companyName, decrypted, out vapType);
            }
        }

        // Take the licence key, decode it and retrieve all the setting values from it
        // Return an error if the hash value extracted from the licence key does not match with the computed one

        public LicenceState Decode(string key, string companyName)
        {
            LicenceState result = LicenceState.DecodeFailed;

            byte[] Key;
            byte[] DecryptedKey = new byte[16];

            byte[] stringToByteArray = new byte[16];
            string decBase36;

            result = LicenceState.DecodeFailed;

            // The attempt is recorded with the key as given, before stripping, and stays
            // DecodeFailed unless every step below succeeds.
            KeyState newKey = new KeyState();
            newKey.key = key;
            newKey.state = LicenceState.DecodeFailed;
            newKey.companyName = companyName;
            newKey.vapType = VAPType.Unknown;

            // After this call, key holds only the 25 base-36 digits.
            LicenceType currentKeytype = ValidateLicenceKey(ref key);

            if (currentKeytype != LicenceType.Undefined)
            {
                Key = GenerateHashKey(companyName);

                // Turns the 25 base-36 digits back into the hex form of the 16-byte ciphertext.
                decBase36 = Convert(36, 16, key);


                int j = 0;
                int i;

                // Sixteen bytes need 32 hex digits. A value below 16^31 loses its leading zero,
                // and Convert's error texts have other lengths, so both cases fall to
                // DecodeFailed.
                if (decBase36.Length == 32)
                {
                    for (i = 0; i < decBase36.Length; i = i + 2)
                    {
                        // Each pair of hex digits becomes one byte; for example "0A" becomes 10.
                        stringToByteArray[j] = byte.Parse(decBase36.Substring(i, 2), System.Globalization.NumberStyles.HexNumber);
                        j++;
                    }

                    DecryptedKey = DecryptLicence(stringToByteArray, Key, CONST_IV);

                    // On success this overwrites baseFields or raises vapFeatures, and the VAP
                    // type is stored in the recorded entry.
                    if (GetValuesDecodedLicence(currentKeytype, DecryptedKey, companyName, out newKey.vapType))
                    {
                        newKey.type = currentKeytype;
                        newKey.state = LicenceState.DecodeSuccess;
                        result = LicenceState.DecodeSuccess;
                    }
                    else
                    {
                        result = LicenceState.DecodeFailed;
                    }
                }
                else
                {
                    result = LicenceState.DecodeFailed;
                }
            }

            // The entry is added whatever the outcome, so _keys also lists failed keys.
            _keys.Add(newKey);
            return result;
        }

        /// <summary>
        /// EU accepts 0 or 1 to 10, except configuration channel 5.
        /// </summary>
        private bool ValidateEUChannelNumber(int channel)
        {
            bool ret = true;

            // && binds tighter than ||, so the test is (outside range and not zero) or equal to
            // the configuration channel.
            if ((channel > CONST_MAX_EU_CHANNEL || channel < CONST_MIN_EU_CHANNEL) && channel != CONST_RANDOM || channel == CONST_EU_CONFIG_CHANNEL)
            {
                ret = false;
            }

            return ret;
        }

        /// <summary>
        /// US accepts 0 or 11 to 61, except 26, 36 and 52.
        /// </summary>
        private bool ValidateUSChannelNumber(int channel)
        {
            bool ret = true;

            if ((channel < CONST_MIN_US_CHANNEL || channel > CONST_MAX_US_CHANNEL) && channel != CONST_RANDOM || channel == CONST_US_CONFIG_CHANNEL || channel == CONST_INVALID_US_CHANNEL_1 || channel == CONST_INVALID_US_CHANNEL_2)
            {
                ret = false;
            }

            return ret;
        }

        /// <summary>
        /// Expects "company,key". A line without a comma makes the [1] index throw, and fields
        /// after a second comma are ignored.
        /// </summary>
        private void SplitLicenceFileLine(string line, out string companyName, out string key)
        {
            companyName = line.Split(new char[] { ',' })[0];
            key = line.Split(new char[] { ',' })[1];
        }

        /// <summary>
        /// A default Licence has a null key, so the file overload takes the base licence from the
        /// file's first line.
        /// </summary>
        public LicenceState Decode(string licenceKeyFileName)
        {
            return Decode(licenceKeyFileName, new Licence());
        }

        // Decode first base licence and then run the given list through the main decode function

        public LicenceState Decode(List<Licence> licences)
        {
            KeyState newKey;
            LicenceState result = LicenceState.DecodeSuccess;

            if (licences.Count > 0)
            {
                // The first entry must look like a base key, by prefix or by the 25-character old
                // style, because its company name governs the rest.
                if (licences[0].key.StartsWith(BASE_PREFIX) || licences[0].key.Length == OLD_STYLE_LICENCE_LEN)
                {
                    // Decode(key, companyName) returns only DecodeFailed or DecodeSuccess, so this
                    // comparison covers every failure.
                    if (Decode(licences[0].key, licences[0].companyName) == LicenceState.DecodeFailed)
                    {
                        return LicenceState.DecodeFailed;
                    }

                    // Keys under the same company are decoded. Others are recorded as name
                    // mismatches without decoding. Either kind of failure downgrades the result to
                    // DecodePartialSuccess but does not stop the loop.
                    for (int i = 1; i < licences.Count; i++)
                    {
                        if (licences[i].companyName.Equals(licences[0].companyName))
                        {
                            if (Decode(licences[i].key, licences[i].companyName) == LicenceState.DecodeFailed)
                            {
                                result = LicenceState.DecodePartialSuccess;
                            }
                        }
                        else
                        {
                            newKey = new KeyState();
                            newKey.companyName = licences[i].companyName;
                            newKey.key = licences[i].key;
                            newKey.state = LicenceState.DecodeFailedCompanyNameMismatch;

                            // The type is guessed from the prefix alone, since the key is never
                            // decoded.
                            if (licences[i].key.StartsWith(VAP_PREFIX))
                            {
                                newKey.type = LicenceType.VAP;
                            }
                            else
                            {
                                newKey.type = LicenceType.Base;
                            }

                            _keys.Add(newKey);
                            result = LicenceState.DecodePartialSuccess;
                        }
                    }
                }
                else
                {
                    return LicenceState.DecodeFailed;
                }
            }
            else
            {
                return LicenceState.DecodeFailed;
            }

            return result;
        }

	    // Function reads the licence key file line by line, decodes each key and stores the remaining key settings
	    // Function returns a state value to indicate the success of file being read and all the keys being decoded
	    // with no ambiguity

        public LicenceState Decode(string licenceKeyFileName, Licence baseLicence)
        {
            string line_read;
            string companyName;
            string tmpKey;

            // Returns InvalidPath for a null, empty or missing file name. Otherwise it returns
            // DecodeFailed if the base line fails, DecodePartialSuccess if any later line fails or
            // mismatches, and DecodeSuccess otherwise.
            LicenceState result = LicenceState.DecodeSuccess;

            if (!string.IsNullOrEmpty(licenceKeyFileName) && File.Exists(licenceKeyFileName))
            {
                KeyState newKey;

                TextReader read_file = new StreamReader(licenceKeyFileName);
                // With no base key given, the first line is consumed as the base. With a base
                // given, the first line is read by the loop below, and the given base itself is
                // not decoded here.
                if (string.IsNullOrEmpty(baseLicence.key))
                {
                    line_read = read_file.ReadLine();

                    SplitLicenceFileLine(line_read, out companyName, out tmpKey);

                    if (Decode(tmpKey, companyName) == LicenceState.DecodeFailed)
                    {
                        result = LicenceState.DecodeFailed;
                    }

                    else
                    {
                        baseLicence = new Licence(companyName, tmpKey);
                    }
                }

                // Reading stops at the first empty line or at the end of the file. A failed base
                // sets DecodeFailed, which skips the loop entirely.
                while (!string.IsNullOrEmpty(line_read = read_file.ReadLine()) && result != LicenceState.DecodeFailed)
                {
                    SplitLicenceFileLine(line_read, out companyName, out tmpKey);

                    // Lines are matched against the base licence's company name. This keeps a file
                    // from mixing other companies' keys into this decode.
                    if (companyName.Equals(baseLicence.companyName))
                    {
                        if (Decode(tmpKey, companyName) == LicenceState.DecodeFailed)
                        {
                            result = LicenceState.DecodePartialSuccess;
                        }
                    }
                    else
                    {
                        newKey = new KeyState();
                        newKey.companyName = companyName;
                        newKey.key = tmpKey;
                        newKey.state = LicenceState.DecodeFailedCompanyNameMismatch;

                        if (tmpKey.StartsWith(VAP_PREFIX))
                        {
                            newKey.type = LicenceType.VAP;
                        }
                        else
                        {
                            newKey.type = LicenceType.Base;
                        }

                        _keys.Add(newKey);

                        result = LicenceState.DecodePartialSuccess;
                    }
                }

                read_file.Close();

                return result;
            }
            else
            {
                return LicenceState.InvalidPath;
            }
        }

        /// <summary>
        /// Volume licences skip every check. Other types must pass the channel check for their
        /// region and have a network ID of 0 or 1 to 255.
        /// </summary>
        private bool ValidateLicenceFields(BaseLicenceFields fields)
        {
            bool result = true;

            if (fields.baseLicenceType != BaseLicenceType.Volume)
            {
                // Validates the licence fields
                switch (fields.region)
                {
                    case Country.EU:
                        {
                            result = ValidateEUChannelNumber(fields.channel);
                            break;
                        }
                    case Country.US:
                        {
                            result = ValidateUSChannelNumber(fields.channel);
                            break;
                        }
                }

                if ((fields.networkId < CONST_MIN_NETWORK_CHANNEL || fields.networkId > CONST_MAX_NETWORK_CHANNEL) && fields.networkId != CONST_RANDOM)
                {
                    result = false;
                }
            }

            return result;
        }

        // Create the MD5 Hash of the given data

        private byte[] GenerateMD5Hash(byte[] data_to_hash)
        {
            // Returns null for empty input. Callers then index the hash and throw, so a company
            // name must keep at least one character after normalization.
            if (data_to_hash.Length == 0)
                return null;

            MD5CryptoServiceProvider x = new MD5CryptoServiceProvider();
            byte[] m_H = x.ComputeHash(data_to_hash);
            return m_H;
        }

        /// <summary>
        /// The same company name must always normalize to the same bytes, because both the AES key
        /// and the hash check derive from them. Any change here alters every key.
        /// </summary>
        private byte[] ConvertCompanyNameToBytes(string companyName)
        {
            byte[] data;

            for (int i = 0; i < companyName.Length; i++)
            {
                // Punctuation, whitespace and separator characters are dropped before hashing.
                if (Char.IsPunctuation(companyName, i) || Char.IsWhiteSpace(companyName, i) || Char.IsSeparator(companyName, i))
                {
                    companyName = companyName.Remove(i, 1);
                }
            }

            // Uppercasing makes the match case-insensitive. ASCII encoding then maps characters
            // outside ASCII to '?'.
            companyName = companyName.ToUpper();

            data = Encoding.ASCII.GetBytes(companyName);

            return data;
        }

        private byte[] ConvertCompanyNameToHash(string companyName)
        {
            byte[] hash;

            byte[] data;
            data = ConvertCompanyNameToBytes(companyName);

            hash = GenerateMD5Hash(data);

            return hash;
        }

        /// <summary>
        /// Fills the base block in the layout GetValuesFromDecodedBaseLicenceKey reads. Bytes 3 and
        /// 7 to 10 are not written here.
        /// </summary>
        private void GenerateBaseLicenceDataToEncrypt(ref byte[] data, BaseLicenceFields fields, string companyName)
        {
            int licenceType = 0;
            int flags = 0; //Flags - Not used

            switch (fields.baseLicenceType)
            {
                case BaseLicenceType.Trial:
                    {
                        licenceType = 0x00;
                        break;
                    }
                case BaseLicenceType.Standard:
                    {
                        licenceType = 0x20;
                        break;
                    }
                case BaseLicenceType.Enterprise:
                    {
						licenceType = 0x40;
                        break;
                    }
                case BaseLicenceType.Volume:
                    {
                        licenceType = 0x80;
                        break;
                    }
            }

            // The type is parsed from decimal text. Standard gives "0" + "32" = "032", which is 32
            // = 0x20, and Volume gives "0128", which is 128 = 0x80. NAorKorea has no case, so it
            // keeps 0x00.
            data[0] = byte.Parse(flags.ToString() + licenceType.ToString());
            data[1] = System.Convert.ToByte(fields.networkId);
            data[2] = System.Convert.ToByte(fields.channel);

            // Bit 0x40 flags the US region. Channels below 64 leave it clear for the decoder to
            // read.
            if (fields.region == Country.US)
            {
                data[2] = System.Convert.ToByte(data[2] + 0x40);
            }

            switch (fields.maxEpops)
            {
                case MaxEpops.Unlimited:
                    {
                        data[6] = 0;
                        break;
                    }
                case MaxEpops.MaxEpops10:
                    {
                        data[6] = 1;
                        break;
                    }
                case MaxEpops.MaxEpops100:
                    {
                        data[6] = 2;
                        break;
                    }
                case MaxEpops.MaxEpops1000:
                    {
                        data[6] = 3;
                        break;
                    }
                case MaxEpops.MaxEpops10000:
                    {
                        data[6] = 4;
                        break;
                    }
                case MaxEpops.MaxEpops100000:
                    {
                        data[6] = 5;
                        break;
                    }
            }

            byte[] hashedCompanyName;
             
            byte[] milliseconds = new byte[10];
            // BitConverter returns four bytes for an int, replacing the ten-byte array. The loop
            // below therefore writes bytes 11 to 14, which makes each run's block differ as the
            // tick count changes.
            milliseconds = BitConverter.GetBytes(Environment.TickCount);

            for (int i = 0; i < milliseconds.Length; i++)
            {
                data[11 + i] = milliseconds[i];
            }

            hashedCompanyName = ConvertCompanyNameToHash(companyName);

            data[4] = hashedCompanyName[0];
            data[5] = hashedCompanyName[1];
        }


        /// <summary>
        /// Builds a 32-byte buffer from the normalized name, the CONST_PRIVATEKEY bytes, and
        /// trailing zeros, then hashes it with MD5 into the 16-byte AES key.
        /// </summary>
        private byte[] GenerateHashKey(string companyName)
        {
            byte[] data = ConvertCompanyNameToBytes(companyName);

            byte[] key = new byte[2 * 16];
            int count;

            // Names longer than 16 bytes contribute their first 16 bytes. Shorter ones contribute
            // all but their last byte. For example, "ACME" gives count 3, so A, C and M fill bytes
            // 0 to 2 and the private bytes fill bytes 3 to 18.
            if (data.Length > 16)
            {
                count = 16;
            }
            else
            {
                count = data.Length - 1;
            }

            for (int i = 0; i < count; i++)
            {
                key[i] = data[i];
            }

            for (int i = 0; i < CONST_PRIVATEKEY.Length; i++)
            {
                key[(i + count)] = CONST_PRIVATEKEY[i];
            }

            byte[] concatenatedKeyHass = GenerateMD5Hash(key);

            return concatenatedKeyHass;
        }

        /// <summary>
        /// Converts a digit string between bases 2 and 36 by long arithmetic, so values wider than
        /// any integer type survive. Invalid input returns an error message instead of throwing,
        /// and callers detect it only by its length.
        /// </summary>
        private string Convert(int from, int to, string s)
        {
            if (string.IsNullOrEmpty(s))
            {
                return "Error: Nothing in Input String";
            }

            s = s.ToUpper();

            if (from < 2 || from > 36 || to < 2 || to > 36)
            {
                return "Base requested outside range";
            }

            int numberLength = s.Length;
            int[] numberArray = new int[numberLength];

            int j = 0;
            int i;

            // Digits are stored least significant first, with A to Z standing for 10 to 35.
            for (i = s.Length - 1; i >= 0; i--)
            {
                if (s[i] >= '0' && s[i] <= '9')
                {
                    numberArray[j++] = s[i] - '0';
                }

                else if ((s[i] >= 'A' && s[i] <= 'Z'))
                {
                    numberArray[j++] = 10 + (s[i] - 'A');
                }

                else
                {
                    return "Error: Input string must only contain any of 0-9 or A-Z";
                }
            }

            foreach (int number in numberArray)
            {
                if (number >= from)
                {
                    return "Error: Not a valid number for this input base";
                }
            }

            // Sizes the digit buffers for the output base. The extra ten cells absorb carries that
            // run past arrayLength.
            int arrayLength = numberLength * ((from / to) + 1);

            int[] fromBaseArray = new int[arrayLength + 10];
            int[] toBaseArray = new int[arrayLength + 10];

            fromBaseArray[0] = 1;
            int tmp;
            int carry;
            int index;

            // toBaseArray accumulates each digit times from^k, and fromBaseArray holds from^k,
            // both as base-to digit arrays with carries pushed upward. For example, Convert(16,
            // 36, "FF") builds 15 + 15*16 = 255 = 7*36 + 3, which is read back as "73".
            for (int k = 0; k < numberLength; k++)
            {
                for (int l = 0; l < arrayLength; l++)
                {
                    toBaseArray[l] += fromBaseArray[l] * numberArray[k];
                    tmp = toBaseArray[l];

                    int x = 0;
                    int y = l;
                    do
                    {
                        x = tmp / to;
                        toBaseArray[y] = tmp - x * to;

                        y = y + 1;
                        toBaseArray[y] = toBaseArray[y] + x;
                        tmp = toBaseArray[y];
                    } while (tmp >= to);
                }

                for (int m = 0; m < arrayLength; m++)
                {
                    fromBaseArray[m] = fromBaseArray[m] * from;
                }

                // Re-normalizes from^k into valid base-to digits before the next digit uses it.
                for (int n = 0; n < arrayLength; n++)
                {
                    tmp = fromBaseArray[n];
                    carry = 0;
                    index = n;
                    do
                    {
                        carry = tmp / to;
                        fromBaseArray[index] = tmp - carry * to;

                        index = index + 1;
                        fromBaseArray[index] = fromBaseArray[index] + carry;
                        tmp = fromBaseArray[index];
                    } while (tmp >= to);
                }
            }

            string value = string.Empty;

            bool found = false;

            // Reads from the top cell down, skipping leading zeros. An all-zero result yields "0".
            for (int p = arrayLength; p >= 0; p--)
            {
                if (toBaseArray[p] != 0)
                {
                    found = true;
                }

                if (found)
                {
                    if (toBaseArray[p] < 10)
                    {
                        value = value + (char)(toBaseArray[p] + '0');
                    }
                    else
                    {
                        value = value + (char)((toBaseArray[p]) + 'A' - 10);
                    }
                }
            }

            if (string.IsNullOrEmpty(value))
            {
                return "0";
            }

            return value;
        }

        // Takes a byte array of plaintext and two keys, and encrypts the plaintext using those keys.  
        // Returns the encrypted ciphertext

        private byte[] EncryptLicence(byte[] plainText, byte[] Key, byte[] IV)
        {
            // Uses the same settings as DecryptLicence: one 16-byte block in ECB mode with no
            // padding.
            RijndaelManaged myRijndael = new RijndaelManaged();
            myRijndael.Mode = CipherMode.ECB;
            myRijndael.Padding = PaddingMode.None;

            myRijndael.Key = Key;
            myRijndael.IV = IV;

            byte[] cipherText;

            ICryptoTransform encryptor = myRijndael.CreateEncryptor();

            cipherText = encryptor.TransformFinalBlock(plainText, 0, plainText.Length);

            return cipherText;
        }

        /// <summary>
        /// The five-character prefix lets ValidateLicenceKey recognize a base key. Any type without
        /// a case, such as NAorKorea, gets X.
        /// </summary>
        private string GenerateBasePrefix(BaseLicenceType baseType)
        {
            switch (baseType)
            {
                case BaseLicenceType.Trial:
                    {
                        return string.Format("{0}T", BASE_PREFIX);
                    }
                case BaseLicenceType.Standard:
                    {
                        return string.Format("{0}S", BASE_PREFIX);
                    }
                case BaseLicenceType.Enterprise:
                    {
                        return string.Format("{0}E", BASE_PREFIX);
                    }
                case BaseLicenceType.Volume:
                    {
                        return string.Format("{0}V", BASE_PREFIX);
                    }
                default:
                    {
                        return string.Format("{0}X", BASE_PREFIX);
                    }
            }
        }

        /// <summary>
        /// If validation fails, an InvalidFields entry is returned without being added to _keys. On
        /// success, the hyphenated key is returned and recorded.
        /// </summary>
        public KeyState EncodeBaseLicence(string companyName, BaseLicenceFields fields)
        {
            KeyState newKey;

            string key = string.Empty;
            byte[] keyInBytes;
            byte[] HashKey = new byte[2 * 16];

            byte[] data = new byte[16];

            newKey = new KeyState();
            newKey.state = LicenceState.InvalidFields;
            newKey.key = string.Empty;
            newKey.type = LicenceType.Base;
            newKey.companyName = companyName;

            if (!ValidateLicenceFields(fields))
            {
                return newKey;
            }

            // A 128-bit value needs at most 25 base-36 digits, because 36^25 exceeds 2^128. Values
            // below 36^24 come out shorter, so the loop rebuilds the block and retries until the
            // tick count gives a 25-digit result.
            while (key.Length != OLD_STYLE_LICENCE_LEN)
            {
                HashKey = GenerateHashKey(companyName);

                GenerateBaseLicenceDataToEncrypt(ref data, fields, companyName);

                keyInBytes = EncryptLicence(data, HashKey, CONST_IV);

                string string_keyInBytes = BitConverter.ToString(keyInBytes, 0);
                string_keyInBytes = string_keyInBytes.Replace("-", "");

                key = Convert(16, CONST_US_CONFIG_CHANNEL, string_keyInBytes);
            }

            newKey.state = LicenceState.Success;

            // Splits the 25 digits into five groups of five after the prefix, giving the
            // 35-character form that ValidateLicenceKey accepts.
            newKey.key = string.Format("{0}-{1}-{2}-{3}-{4}-{5}", GenerateBasePrefix(fields.baseLicenceType), key.Substring(0, 5), key.Substring(5, 5), key.Substring(10, 5), key.Substring(15, 5), key.Substring(20));

            _keys.Add(newKey);

            return newKey;
        }

        /// <summary>
        /// Fills the VAP block: byte 0 is set to 1, byte 1 holds the feature code, bytes 9 and 10
        /// the name hash, and bytes 11 to 14 the tick count.
        /// </summary>
        private void GenerateVAPLicenceDataToEncrypt(ref byte[] data, string companyName, VAPType type)
        {
            data[0] = 1;

            switch (type)
            {
                case VAPType.MaxPages6:
                    {
                        data[1] = 1;
                        break;
                    }
                case VAPType.EnableAntennaDiversity:
                    {
                        data[1] = 2;
                        break;
                    }
            }

            byte[] hashedCompanyName;
            hashedCompanyName = ConvertCompanyNameToHash(companyName);

            data[9] = hashedCompanyName[0];
            data[10] = hashedCompanyName[1];

            byte[] milliseconds = new byte[10];
            milliseconds = BitConverter.GetBytes(Environment.TickCount);

            for (int i = 0; i < 4; i++)
            {
                data[11 + i] = milliseconds[i];
            }
        }

        /// <summary>
        /// The "VAP" start is what ValidateLicenceKey checks. The two letters after it name the
        /// feature, and XY covers Unknown.
        /// </summary>
        private string GenerateVapPrefix(VAPType type)
        {
            switch (type)
            {
                case VAPType.EnableAntennaDiversity:
                    {
                        return string.Format("{0}AD", VAP_PREFIX);
                    }
                case VAPType.MaxPages6:
                    {
                        return string.Format("{0}MP", VAP_PREFIX);
                    }
                default:
                    {
                        return string.Format("{0}XY", VAP_PREFIX);
                    }
            }
        }

        /// <summary>
        /// Accepts any VAPType, including Unknown, which leaves byte 1 unset. It returns and
        /// records a Success entry once the retry loop ends.
        /// </summary>
        public KeyState EncodeVAP(string companyName, VAPType type)
        {
            KeyState newKey;

            string key = string.Empty;
            byte[] keyInBytes;
            byte[] HashKey = new byte[2 * 16];

            byte[] data = new byte[16];

            newKey = new KeyState();
            newKey.state = LicenceState.InvalidFields;
            newKey.key = string.Empty;
            newKey.type = LicenceType.VAP;
            newKey.companyName = companyName;

            // Retries for the same reason as EncodeBaseLicence: the base-36 form must have exactly
            // 25 digits.
            while (key.Length != OLD_STYLE_LICENCE_LEN)
            {
                HashKey = GenerateHashKey(companyName);
                GenerateVAPLicenceDataToEncrypt(ref data, companyName, type);

                keyInBytes = EncryptLicence(data, HashKey, CONST_IV);

                string string_keyInBytes = BitConverter.ToString(keyInBytes, 0);
                string_keyInBytes = string_keyInBytes.Replace("-", "");

                key = Convert(16, CONST_US_CONFIG_CHANNEL, string_keyInBytes);
            }

            newKey.state = LicenceState.Success;

            newKey.key = string.Format("{0}-{1}-{2}-{3}-{4}-{5}", GenerateVapPrefix(type), key.Substring(0, 5), key.Substring(5, 5), key.Substring(10, 5), key.Substring(15, 5), key.Substring(20));

            _keys.Add(newKey);

            return newKey;
        }

        /// <summary>
        /// Overwrites the file with one "company,key" line per _keys entry, failed ones included.
        /// The given company name is used on every line in place of each entry's own.
        /// </summary>
        public bool CreateLicenceFile(string companyName, string licenceFileName)
        {
            if (!string.IsNullOrEmpty(licenceFileName) && !string.IsNullOrEmpty(companyName))
            {
                TextWriter write_file = new StreamWriter(licenceFileName);

                StringBuilder concatnatedLicenceKeys = new StringBuilder();

                foreach (KeyState key in _keys)
                {
                    concatnatedLicenceKeys = new StringBuilder();
                    concatnatedLicenceKeys.Append(string.Format("{0},{1}", companyName, key.key));
                    write_file.WriteLine(concatnatedLicenceKeys);
                }

                write_file.Close();

                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// One decode or encode outcome: the key as given or produced, its state, company and type.
        /// </summary>
        public struct KeyState
        {
            public LicenceType type;
            public string key;
            public LicenceState state;
            public string companyName;
            public VAPType vapType;

            public KeyState(LicenceType lType, string lkey, LicenceState lState, string company, VAPType vType)
            {
                type = lType;
                key = lkey;
                state = lState;
                companyName = company;
                vapType = vType;
            }
        }

        public struct Licence
        {
            public string companyName;
            public string key;

            public Licence(string company, string lkey)
            {
                companyName = company;
                key = lkey;
            }
        }

        /// <summary>
        /// The enum values are the EPOP counts themselves. Key bytes store the codes 0 to 5
        /// instead, so adding a member requires matching cases in both the encoder and the decoder.
        /// </summary>
        public enum MaxEpops
        {
            Unlimited = 0,
            MaxEpops10 = 10,
            MaxEpops100 = 100,
            MaxEpops1000 = 1000,
            MaxEpops10000 = 10000,
            MaxEpops100000 = 100000
        }

        /// <summary>
        /// Input to EncodeBaseLicence and the store for decoded base settings. The channel must fit
        /// in six bits for the region bit to survive.
        /// </summary>
        public struct BaseLicenceFields
        {
            public BaseLicenceType baseLicenceType;
            public int channel;
            public int networkId;
            public Country region;
            public MaxEpops maxEpops;
            public bool enableSecondaryChannel;
        }

        /// <summary>
        /// Holds VAP feature settings. These only change when a VAP key decodes, starting from the
        /// constructor's defaults.
        /// </summary>
        private struct VAPFeatures
        {
            public int numPagesSupported;
            public bool antennaDiversity;
        }
    } // END OF CLASS
} // END OF NAMESPACE LicenceKeyLib
