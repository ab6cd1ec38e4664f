using System;

namespace SensorEdit
{
	public class ValueChangedEventArgs : EventArgs
	{
		public byte NewValue { get; set; }
		public ValueChangedEventArgs(byte newValue) { NewValue = newValue; }
	}

	/// <summary>
	/// Holds one device's identity (short address, line, serial number, firmware version) and
	/// copies it into whichever settings dialog is opened. Set the properties before calling a Show
	/// method, because each dialog gets the values current at that moment.
	/// </summary>
	public class SensorMain
	{
        /// <summary>
        /// Short address
        /// </summary>
		private byte m_Address;
        public byte ShortAddress { get { return m_Address; } set { m_Address = value; } }

        /// <summary>
        /// DALI line
        /// </summary>
		private RenleLio.ECGs m_DALILine;

		public RenleLio.ECGs DALILine { get { return m_DALILine; } set { m_DALILine = value; } }

		/// <summary>
		/// 255 is the starting slave type until the switch dialog or a caller sets one.
		/// </summary>
		private byte _slaveType = 255;
		private RenleLio.Comms m_Cyvetia;

        /// <summary>
        /// Property access to the Cyvetia object
        /// </summary>
		public RenleLio.Comms Cyvetia { get { return m_Cyvetia; } set { m_Cyvetia = value; } }

        /// <summary>
        /// Firmware version number
        /// </summary>
		private int m_VersionNumber;

		public int VersionNumber { get { return m_VersionNumber; } set { m_VersionNumber = value; } }

        /// <summary>
        /// Picker flag
        /// </summary>
		private bool _Peek;

		public bool Peek { get { return _Peek; } set { _Peek = value; } }

		public byte SlaveType { get { return _slaveType; } set { _slaveType = value; } }

        /// <summary>
        /// Number of switches linked to this controller
        /// </summary>
		private int m_SwitchCount = 1;

		public int SwitchCount { get { return m_SwitchCount; } set { m_SwitchCount = value; } }

        /// <summary>
        /// Serial number of the slave that we want to edit
        /// </summary>
		private uint m_SerialNumber;

		public uint SerialNumber { get { return m_SerialNumber; } set { m_SerialNumber = value; } }

        /// <summary>
        /// Show the dialog box for the CS01 Controller
        /// </summary>
		public void ShowSwitch(bool isMultiSwitch)
		{
			dlgSwitch frmSwitch = new dlgSwitch();

			frmSwitch.SlaveType = _slaveType;
			frmSwitch.VersionNumber = m_VersionNumber;
			frmSwitch.Cyvetia = m_Cyvetia;
			frmSwitch.ShortAddress = m_Address;
			frmSwitch.DALILine = m_DALILine;
			frmSwitch.SerialNumber = m_SerialNumber;
			frmSwitch.SwitchCount = m_SwitchCount;

			// The single or multi switch layout is chosen after all properties are copied, so the
			// layout call can already see them.
			if (isMultiSwitch)
			{
				frmSwitch.UseMultiSwitch();
			}
			else
			{
				frmSwitch.UseSingleSwitch();
			}

			// Modal: the method returns only after the user closes the dialog.
			frmSwitch.ShowDialog();

			// Only the switch dialog hands its slave type back, so a type changed there is the one
			// the next call passes in. The other dialogs return nothing to this object.
			_slaveType = frmSwitch.SlaveType;
		}

        /// <summary>
        /// Show the dialog box for the PD01 CEC/IP or LD01 Linear daylight device 
        /// </summary>
		public void ShowSensor()
		{
			dlgSensor dlgSensor1 = new dlgSensor();
			dlgSensor1.VersionNumber = m_VersionNumber;
			dlgSensor1.Cyvetia = m_Cyvetia;
			dlgSensor1.ShortAddress = m_Address;
			dlgSensor1.DALILine = m_DALILine;
			dlgSensor1.SerialNumber = m_SerialNumber;
			// Only the sensor dialog gets the picker flag.
			dlgSensor1.Peek = _Peek;
			
			dlgSensor1.ShowDialog();
		}

        public void ShowPIR() 
		{
			dlgPIR dlgPIR1 = new dlgPIR();
			dlgPIR1.VersionNumber = m_VersionNumber;
			dlgPIR1.Cyvetia = m_Cyvetia;
			dlgPIR1.ShortAddress = m_Address;
			dlgPIR1.DALILine = m_DALILine;
			dlgPIR1.SerialNumber = m_SerialNumber;

			dlgPIR1.ShowDialog();
		}

        public void ShowPe() 
		{
			DlgPe dlgPE = new DlgPe();
			
			dlgPE.VersionNumber = m_VersionNumber;
			dlgPE.Cyvetia = m_Cyvetia;
			dlgPE.ShortAddress = m_Address;
			dlgPE.DaliLine = m_DALILine;
			dlgPE.SerialNumber = m_SerialNumber;

			dlgPE.ShowDialog();
		}	
	}
}
