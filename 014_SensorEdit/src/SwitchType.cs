using System;
using System.Collections.Generic;
using System.Windows.Forms;
using RenleLio;

namespace SensorEdit
{
    /// <summary>
    /// One entry of the switch type list: Id is the function byte the device stores (the order of
    /// Comms.SwitchType), Description the text shown. Both sensor entries of a four-switch module
    /// are Id 7 and differ only by Description.
    /// </summary>
    public class SwitchType
    {
        public int Id { get; private set; }
        public string Description { get; private set; }

        public SwitchType(Comms.SwitchType id, string description)
        {
            Id = (int)id;
            Description = description;
        }

        /// <summary>
        /// A rotary slave (on switch 1) offers only the rotary types, the memory rotary from
        /// version 0x0200; any other switch the push-button types, and a four-switch module
        /// (includeSensors) also the sensor inputs.
        /// </summary>
        public static List<SwitchType> GetSwitchesList(bool includeSensors, int version, Comms.SLAVE_TYPE slaveType)
        {
            List<SwitchType> list = new List<SwitchType>();
            if (slaveType == Comms.SLAVE_TYPE.ROTARY_SLAVE)
            {
                list.Add(new SwitchType(Comms.SwitchType.SwitchtypeRotary, "Rotary"));
                if (version >= 0x0200)
                    list.Add(new SwitchType(Comms.SwitchType.SwitchtypeMemoryRotary, "Memory Rotary"));
                return list;
            }
            list.Add(new SwitchType(Comms.SwitchType.SwitchtypeAction, "Action"));
            list.Add(new SwitchType(Comms.SwitchType.SwitchtypeToggle, "Toggle"));
            list.Add(new SwitchType(Comms.SwitchType.SwitchtypeDimmer, "Dimmer"));
            list.Add(new SwitchType(Comms.SwitchType.SwitchtypeMemoryDimmer, "Memory Dimmer"));
            list.Add(new SwitchType(Comms.SwitchType.SwitchtypeMaintained, "Maintained"));
            if (includeSensors)
            {
                list.Add(new SwitchType(Comms.SwitchType.SwitchtypeMaintainedSensor, "Sensor Presence"));
                list.Add(new SwitchType(Comms.SwitchType.SwitchtypeMaintainedSensor, "Sensor Absence"));
            }
            return list;
        }

        /// <summary>Selects the first entry of type id; throws when the list holds none.</summary>
        public static void SetSwitchType(ComboBox cb, int id)
        {
            foreach (object item in cb.Items)
            {
                if (((SwitchType)item).Id == id)
                {
                    cb.SelectedItem = item;
                    return;
                }
            }
            throw new ArgumentException("The switch type list holds no type " + id);
        }
    }
}
