using System;
using System.Windows.Forms;

namespace SensorEdit
{
    /// <summary>
    /// One entry of a command list: the text shown, the byte the device stores, and whether the
    /// value is typed in a box beside the list (Extra, the "Custom" entry).
    /// </summary>
    public class ActionTag
    {
        public string Text;
        public byte TagValue;
        public bool Extra;

        public ActionTag(string text, byte tagValue, bool extra = false)
        {
            Text = text;
            TagValue = tagValue;
            Extra = extra;
        }

        public override string ToString()
        {
            return Text;
        }
    }

    /// <summary>
    /// Fills the editors' combo boxes and converts between their selections and the bytes the
    /// device stores. Targets are the four-entry lists Broadcast, Group, Address, Disabled with an
    /// address list beside them; commands are lists of ActionTag.
    /// </summary>
    public class UIHelper
    {
        const int TARGET_BROADCAST = 0, TARGET_GROUP = 1, TARGET_ADDRESS = 2, TARGET_DISABLED = 3;

        static readonly string[] LedModes = { "Communication Status", "Group Status", "Scene Status",
            "Night Light", "Disabled", "Toggle", "Motion", "Eco" };
        const int OLD_LED_MODES = 5;

        #region Targets
        public void PrimeTargets(ComboBox cb)
        {
            cb.Items.Clear();
            cb.Items.AddRange(new object[] { "Broadcast", "Group", "Address", "Disabled" });
        }

        /// <summary>
        /// Groups are listed 1 to 16 and addresses 0 to 63, each at the index of its number;
        /// broadcast and disabled targets take no address.
        /// </summary>
        public void PrimeAddressOptions(ComboBox cbAddr, byte targetType, byte selected)
        {
            cbAddr.Items.Clear();
            if (targetType == TARGET_GROUP)
            {
                for (int i = 0; i < 16; i++)
                    cbAddr.Items.Add((i + 1).ToString());
            }
            else if (targetType == TARGET_ADDRESS)
            {
                for (int i = 0; i < 64; i++)
                    cbAddr.Items.Add(i.ToString());
            }
            cbAddr.Enabled = cbAddr.Items.Count > 0;
            if (selected < cbAddr.Items.Count)
                cbAddr.SelectedIndex = selected;
        }

        /// <summary>
        /// 0 is an empty (disabled) target; any other byte is decoded as DALIUtils.ExtractTarget
        /// does: 0xFE/0xFF broadcast, bit 7 group, else a short address.
        /// </summary>
        public void SetAddressType(ComboBox cbType, ComboBox cbAddr, byte target)
        {
            bool broadcast, group, direct;
            byte address;
            int type;

            DALIUtils.ExtractTarget(target, out broadcast, out group, out direct, out address);
            if (target == 0)
                type = TARGET_DISABLED;
            else if (broadcast)
                type = TARGET_BROADCAST;
            else if (group)
                type = TARGET_GROUP;
            else
                type = TARGET_ADDRESS;

            cbType.SelectedIndex = type;
            PrimeAddressOptions(cbAddr, (byte)type, address);
        }

        /// <summary>
        /// The target byte of the selection, sent as a command (low bit set): broadcast 0xFF,
        /// group g 0x81 + 2g, address a 2a + 1; Disabled gives 0.
        /// </summary>
        public byte ExtractTarget(ComboBox cbType, ComboBox cbAddr)
        {
            int type = cbType.SelectedIndex;
            if (type < TARGET_BROADCAST || type > TARGET_ADDRESS)
                return 0;

            RenleLio.CyvetiaTarget target = new RenleLio.CyvetiaTarget();
            target.SetTarget((byte)type, (byte)Math.Max(cbAddr.SelectedIndex, 0), false);
            return target.Target;
        }
        #endregion

        #region Tagged lists
        static void Fill(ComboBox cb, params ActionTag[] tags)
        {
            cb.Items.Clear();
            cb.Items.AddRange(tags);
        }

        /// <summary>
        /// Replaces a list's texts (from its designer) by tags whose values come from their
        /// positions.
        /// </summary>
        static void TagItems(ComboBox cb, Func<int, byte> valueAt)
        {
            object[] items = new object[cb.Items.Count];
            cb.Items.CopyTo(items, 0);
            cb.Items.Clear();
            for (int i = 0; i < items.Length; i++)
                cb.Items.Add(new ActionTag(items[i].ToString(), valueAt(i)));
        }

        static ActionTag[] Scenes()
        {
            ActionTag[] scenes = new ActionTag[16];
            for (int i = 0; i < 16; i++)
                scenes[i] = new ActionTag("Scene " + i.ToString("00"), (byte)(16 + i));
            return scenes;
        }

        static ActionTag Custom()
        {
            return new ActionTag("Custom", 150, true);
        }

        /// <summary>The DALI commands a switch or sequence sends, with "No action" (0xFF) and Custom.</summary>
        static ActionTag[] DaliCommands()
        {
            ActionTag[] basic = {
                new ActionTag("Off", 0), new ActionTag("Up", 1), new ActionTag("Down", 2),
                new ActionTag("Step up", 3), new ActionTag("Step down", 4), new ActionTag("Recall Max", 5),
                new ActionTag("Recall Min", 6), new ActionTag("Step down and off", 7),
                new ActionTag("On and step up", 8) };
            ActionTag[] all = new ActionTag[basic.Length + 18];
            basic.CopyTo(all, 0);
            Scenes().CopyTo(all, basic.Length);
            all[all.Length - 2] = new ActionTag("No action", 0xFF);
            all[all.Length - 1] = Custom();
            return all;
        }

        /// <summary>
        /// Selects the entry holding value; a value no entry holds selects the Custom entry, or
        /// the first entry of a list without one. Returns the entry selected.
        /// </summary>
        static ActionTag Select(ComboBox cb, byte value)
        {
            int custom = -1;
            for (int i = 0; i < cb.Items.Count; i++)
            {
                ActionTag tag = cb.Items[i] as ActionTag;
                if (tag == null)
                    continue;
                if (tag.Extra)
                    custom = i;
                else if (tag.TagValue == value)
                {
                    cb.SelectedIndex = i;
                    return tag;
                }
            }
            if (custom >= 0)
                cb.SelectedIndex = custom;
            else if (cb.Items.Count > 0)
                cb.SelectedIndex = 0;
            return cb.SelectedItem as ActionTag;
        }

        /// <summary>The selected entry's value, or defaultValue when none is selected.</summary>
        public static byte GetTagValue(ComboBox cb, byte defaultValue)
        {
            ActionTag tag = cb.SelectedItem as ActionTag;
            return tag == null ? defaultValue : tag.TagValue;
        }

        /// <summary>
        /// Selects the entry holding value; a value no entry holds (a device never written holds
        /// 0) falls back as Select does.
        /// </summary>
        public static void SetTagIndex(ComboBox cb, byte value)
        {
            Select(cb, value);
        }

        public void SelectindexSetAction(ComboBox cb, byte value)
        {
            Select(cb, value);
        }

        public void SelectindexSetActionSeq(ComboBox cb, byte value)
        {
            Select(cb, value);
        }

        public byte SelectindexGetAction(ComboBox cb)
        {
            return GetTagValue(cb, 0);
        }

        public bool IsItemCustomSelected(ComboBox cb)
        {
            ActionTag tag = cb.SelectedItem as ActionTag;
            return tag != null && tag.Extra;
        }

        /// <summary>
        /// Selects the action and puts its byte in the value box, which shows only for Custom
        /// (the box is what SwitchActionsGet reads).
        /// </summary>
        public void ActionSelectindex(ComboBox cb, NumericUpDown num, byte value)
        {
            ActionTag tag = Select(cb, value);
            if (tag == null)
                return;
            num.Visible = tag.Extra;
            num.Value = tag.Extra || tag.TagValue == value ? value : tag.TagValue;
        }

        /// <summary>
        /// The toggle's third action comes from the device type list, which has no Custom entry:
        /// an unknown type selects the first.
        /// </summary>
        public void ActionToggleSelectindex(ComboBox cb, NumericUpDown num, byte value)
        {
            ActionSelectindex(cb, num, value);
        }
        #endregion

        #region Switch actions
        public void PrimeAction_FullList(ComboBox cb, byte defaultValue)
        {
            Fill(cb, DaliCommands());
            Select(cb, defaultValue);
        }

        public void PrimeAction_SeqList(ComboBox cb, byte defaultValue)
        {
            PrimeAction_FullList(cb, defaultValue);
        }

        /// <summary>The DALI device types (IEC 62386-2xx) a toggle or maintained switch acts on.</summary>
        public void PrimeAction_DeviceType(ComboBox cb)
        {
            Fill(cb, new ActionTag("Any device", 0xFF), new ActionTag("Fluorescent lamps", 0),
                new ActionTag("Emergency lighting", 1), new ActionTag("Discharge lamps", 2),
                new ActionTag("Low voltage halogen", 3), new ActionTag("Incandescent dimmer", 4),
                new ActionTag("DC converter", 5), new ActionTag("LED modules", 6),
                new ActionTag("Switching (relay)", 7), new ActionTag("Colour control", 8));
            cb.SelectedIndex = 0;
        }

        public void PrimeAction_DimmerOn(ComboBox cb)
        {
            ActionTag[] on = new ActionTag[19];
            on[0] = new ActionTag("Recall Max", 5);
            on[1] = new ActionTag("On and step up", 8);
            Scenes().CopyTo(on, 2);
            on[18] = Custom();
            Fill(cb, on);
            cb.SelectedIndex = 0;
        }

        public void PrimeAction_MemoryDimmerOn(ComboBox cb)
        {
            Fill(cb, new ActionTag("On to memory level", 10), new ActionTag("Recall Max", 5), Custom());
            cb.SelectedIndex = 0;
        }

        public void PrimeAction_DimmerOff(ComboBox cb)
        {
            Fill(cb, new ActionTag("Off", 0), new ActionTag("Step down and off", 7), new ActionTag("Recall Min", 6), Custom());
            cb.SelectedIndex = 0;
        }

        public void PrimeAction_DimmerUp(ComboBox cb)
        {
            Fill(cb, new ActionTag("Up", 1), new ActionTag("Step up", 3), Custom());
            cb.SelectedIndex = 0;
        }

        public void PrimeAction_DimmerDown(ComboBox cb)
        {
            Fill(cb, new ActionTag("Down", 2), new ActionTag("Step down", 4), Custom());
            cb.SelectedIndex = 0;
        }

        public void PrimeFullLEDModes(ComboBox cb)
        {
            PrimeLEDModes(cb, LedModes.Length);
        }

        public void PrimeOldLEDModes(ComboBox cb)
        {
            PrimeLEDModes(cb, OLD_LED_MODES);
        }

        static void PrimeLEDModes(ComboBox cb, int count)
        {
            cb.Items.Clear();
            for (int i = 0; i < count; i++)
                cb.Items.Add(new ActionTag(LedModes[i], (byte)i));
        }
        #endregion

        #region Sensor lists
        /// <summary>The detection actions of the designer's list are 1 (Recall Max) onwards.</summary>
        public void PrimeDetectionCommands(ComboBox cb)
        {
            TagItems(cb, i => (byte)(i + 1));
        }

        /// <summary>
        /// The idle-off actions of the designer's list: 1 to 11, then the four "Store in Scene
        /// 16" warnings 16 to 19.
        /// </summary>
        public void PrimeWarningCommands(ComboBox cb)
        {
            TagItems(cb, i => (byte)(i < 11 ? i + 1 : i + 5));
        }

        public void SelectindexWarningCommands(ComboBox cb, byte value)
        {
            Select(cb, value);
        }

        public byte SelectindexGetWarningCommands(ComboBox cb)
        {
            return GetTagValue(cb, 0);
        }

        public void PrimeAction_WarnMode(ComboBox cb)
        {
            Fill(cb, new ActionTag("No warning", 0), new ActionTag("Warn to Min, wait 1 min", 1),
                new ActionTag("Warn to Min, wait 2 min", 2), new ActionTag("Warn to Min, wait 5 min", 3),
                new ActionTag("Warn to Min, wait 10 min", 4));
            cb.SelectedIndex = 0;
        }

        public void SetAction_WarnMode(ComboBox cb, byte value)
        {
            Select(cb, value);
        }

        public void PrimeAction_PowerOn(ComboBox cb)
        {
            Fill(cb, new ActionTag("No action", 0), new ActionTag("Sensor on", 1), new ActionTag("Sensor off", 2),
                new ActionTag("Recall Max", 3), new ActionTag("Off", 4));
            cb.SelectedIndex = 0;
        }

        /// <summary>1 is "No action" (an absence sensor needs it for both received commands).</summary>
        public void PrimeAction_ReceivedOffCommand(ComboBox cb)
        {
            Fill(cb, new ActionTag("No action", 1), new ActionTag("Turn sensor off", 2),
                new ActionTag("Sensor off until no motion", 3), new ActionTag("Sensor off for the override period", 4),
                new ActionTag("Sensor off until the next On", 5));
            cb.SelectedIndex = 0;
        }

        public void PrimeAction_ReceivedOnCommand(ComboBox cb)
        {
            Fill(cb, new ActionTag("No action", 1), new ActionTag("Turn sensor on", 2),
                new ActionTag("Restart the override period", 3), new ActionTag("Sensor on for the override period", 4),
                new ActionTag("Sensor on until the next Off", 5));
            cb.SelectedIndex = 0;
        }

        /// <summary>The designer's permission modes are 0 onwards.</summary>
        public void PrimeAction_PermissionModeSimple(ComboBox cb)
        {
            TagItems(cb, i => (byte)i);
        }

        public void PrimeAction_PowerOnMode(ComboBox cb, byte defaultValue)
        {
            Fill(cb, new ActionTag("Unchanged", 0xFF), new ActionTag("On", 1), new ActionTag("Off", 0));
            Select(cb, defaultValue);
        }
        #endregion
    }
}
