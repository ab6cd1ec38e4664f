namespace DaliSupportMDB
{
    /// <summary>
    /// The group commands of a controller: the DALI command each sends to a group (OFF, RECALL
    /// MAX LEVEL, RECALL MIN LEVEL).
    /// </summary>
    public enum DALIPort2 : byte
    {
        GBCMD_OFF = 0x00,
        GBCMD_ON = 0x05,
        GBCMD_MAX = 0x06
    }

    /// <summary>The project (the set of a site's controller databases) of the data folder.</summary>
    public class EasyProjectSupport
    {
    }

    /// <summary>A timer of a controller's database as the controller runs it.</summary>
    public class TimerInfo
    {
    }
}
