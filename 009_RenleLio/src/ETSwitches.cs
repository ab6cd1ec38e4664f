namespace RenleLio
{
    /// <summary>
    /// The switch index of an action register: SwitchActionRead/Write address 204 + profile +
    /// 4 × switch, so actions 1 to 4 are switches 0 to 3.
    /// </summary>
    public class ETSwitches
    {
        public const byte SWITCH_ACTION_1 = 0;
        public const byte SWITCH_ACTION_2 = 1;
        public const byte SWITCH_ACTION_3 = 2;
        public const byte SWITCH_ACTION_4 = 3;
    }

    /// <summary>
    /// Values of ECG.QueryResult: 1 when the device was found (2, set by the addressed ECG
    /// constructor, means none).
    /// </summary>
    public class Queries
    {
        public const byte YES = 1;
    }
}
