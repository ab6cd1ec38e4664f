using System;

namespace DALIMaps
{
    /// <summary>
    /// The licence constants of the dongle, the C# twin of 008's SentinelKeysLicense.vb: the same
    /// licence and feature IDs under the names PELTARODongle reads.
    /// </summary>
    public class SentinelKeysLicense
    {
        public const UInt32 SentinelDefaultSoftwareKeyID = 12660;

        // Sentinel Protection feature IDs
        public const UInt32 SP_ID_OP_MODE = 7;
        public const UInt32 SP_ID_BETA_NUM_RUNS = 8;
        public const UInt32 SP_ID_BETA_END_DATE = 9;
        public const UInt32 SP_ID_NETWORK_LIMIT = 10;
        public const UInt32 SP_ID_PRODUCT_ID = 12;
        public const UInt32 SP_ID_SEATS = 24;
        public const UInt32 SP_ID_CLIENTS = 26;
        public const UInt32 Challenge_AES_SP_Simple_Query = 35;
        public const UInt32 SP_ID_KEY_VERSION = 36;

        // Placeholder: the vendor software key is supplied at build time.
        public UInt32 SOFTWARE_KEY = 0;

        public const int SP_NUM_OF_QR = 500;
        public const int SP_LEN_OF_QR = 4;

        // Placeholders: the challenge and response tables (SP_NUM_OF_QR rows of SP_LEN_OF_QR
        // bytes) are supplied at build time.
        public byte[,] QUERY_SP_CHALLENGE_AES_SP_SIMPLE_QUERY = new byte[SP_NUM_OF_QR, SP_LEN_OF_QR];
        public byte[,] RESPONSE_SP_CHALLENGE_AES_SP_SIMPLE_QUERY = new byte[SP_NUM_OF_QR, SP_LEN_OF_QR];
    }
}
