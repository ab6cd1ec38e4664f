// Stand-in for the dongle vendor's SDK (SentinelKey, SentinelKeysFunc), which isn't on this
// machine. There is no dongle here: every call answers "unit not found", never success, and
// writes nothing into the caller's buffers, so every licence check of the suite stays in force.
using System;

public static class SentinelKeysFunc
{
    public const UInt32 SP_SUCCESS = 0;
    public const UInt32 SP_UNIT_NOT_FOUND = 12;
}

public class SentinelKey
{
    /// <summary>Finds no key and takes no licence.</summary>
    public UInt32 SFNTGetLicense(UInt32 developerId, UInt32 softwareKey, UInt32 licenseId, UInt32 flags)
    {
        return SentinelKeysFunc.SP_UNIT_NOT_FOUND;
    }

    public UInt32 SFNTGetLicense(UInt32 developerId, byte[] softwareKey, UInt32 licenseId, UInt32 flags)
    {
        return SentinelKeysFunc.SP_UNIT_NOT_FOUND;
    }

    public UInt32 SFNTReadInteger(UInt16 featureId, out UInt32 value)
    {
        value = 0;
        return SentinelKeysFunc.SP_UNIT_NOT_FOUND;
    }

    public UInt32 SFNTReadString(UInt16 featureId, byte[] buffer, UInt32 length)
    {
        return SentinelKeysFunc.SP_UNIT_NOT_FOUND;
    }

    public UInt32 SFNTCounterDecrement(UInt16 featureId, UInt32 amount)
    {
        return SentinelKeysFunc.SP_UNIT_NOT_FOUND;
    }

    public UInt32 SFNTQueryFeature(UInt32 featureId, UInt32 flags, byte[] query, UInt32 queryLength, byte[] response, UInt32 responseLength)
    {
        return SentinelKeysFunc.SP_UNIT_NOT_FOUND;
    }
}
