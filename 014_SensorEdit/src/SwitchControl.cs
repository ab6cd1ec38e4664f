/*
 * Edits one switch input of a device in a WinForms panel: the switch type, sequence settings, LED
 * options, four targets and four action bytes, plus per-profile bits packed into shared
 * enable-flag bytes. The host sets DeviceType, SwitchNo, SlaveType, VersionNumber, Profile and the
 * comms object, then calls the *ReadFromDevice methods or the *Set methods to fill the controls,
 * and later the *Get or *WriteToDevice methods to turn the controls back into bytes. Every device
 * read or write first calls SwitchSelectSet with m_SwitchNo, and the per-switch calls that follow
 * carry no switch number. User edits go through FlagAsDirty or FlagProfileAsDirty, which raise
 * ConfigModifiedEvent so the host can react.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace SensorEdit {
	public partial class SwitchControl : UserControl {
		/// <summary>
		/// Device kinds that decide which switch types are offered and which LED controls
		/// SetLedVisible shows.
		/// </summary>
		public enum CyvetiaDeviceType {
			SingleSwitch = 0,
			DC0402 = 1,
			Master = 2,
			Aux = 3
		}

		/// <summary>
		/// Signature of ConfigModifiedEvent, which takes no arguments; listeners read Dirty or
		/// ProfileSequenceDirty to see which part changed.
		/// </summary>
		public delegate void ConfigModifiedHandler ();

		/// <summary>
		/// Raised by FlagAsDirty (only when not read-only), FlagAsClean and FlagProfileAsDirty.
		/// </summary>
		public event ConfigModifiedHandler ConfigModifiedEvent;

		private RenleLio.Comms m_Cyvetia = null;
		private byte m_Address = 0;
		private byte m_Profile;
		/// <summary>
		/// Handed to the Advanced dialog as is when the device is not connected or VersionNumber is
		/// below 0x0200, because then it is never read.
		/// </summary>
		private byte m_PowerOnMode = 0xFF;
		private RenleLio.ECGs m_DALILine;
		/// <summary>
		/// Switch timing values, filled by SwitchTimingSet or by the Advanced dialog and returned
		/// by SwitchTimingGet; nothing else in this class uses them.
		/// </summary>
		private byte m_Deboune;
		private byte m_ShortPress;
		private byte m_LongPressStart;
		private byte m_LongPressRepeat;
		private byte m_ReleaseDebounce;
		private byte m_MaxShortTime;
		private int m_VersionNumber;
		private CyvetiaDeviceType m_Type = CyvetiaDeviceType.SingleSwitch;
		private byte m_SwitchNo;
		/// <summary>
		/// Compared with 0, 1 and 2, and only while SwitchNo is 1; for other switches it does not
		/// affect the checks here.
		/// </summary>
		private byte _slaveType = Byte.MaxValue;
		/// <summary>
		/// Cached LED mode tag so SetLedVisible can reselect it after the mode list has been primed
		/// again.
		/// </summary>
		private byte _ledMode = 1;
		/// <summary>
		/// Starts true, so a freshly built control counts as changed until the host calls
		/// FlagAsClean or one of the Set methods that clear it.
		/// </summary>
		private bool m_Dirty = true;
		private bool m_ProfileSequenceDirty = true;
		private Boolean _IsReadOnly = false;
		/// <summary>
		/// Both dialogs are created once and kept, so the sequences they hold survive between
		/// openings and the Get/Set sequence methods work without showing them.
		/// </summary>
		private dlgSequence dlgSeq = new dlgSequence();
		private dlgSequenceSingle dlgSingleSeq = new dlgSequenceSingle();
		/// <summary>
		/// Maps an index of cboOverrideMode to the byte stored on the device: index 0 is 0xFE, 1 is
		/// 0xFF, 2 is 0x00.
		/// </summary>
		private byte[] m_OverrideRange = { 0xFE, 0xFF, 0x00 };

		/// <summary>
		/// The list last bound to cbSwitchType; UpdateSensorConfig searches it, so it must stay the
		/// same object as the DataSource.
		/// </summary>
		private List<SwitchType> _SwitchTypes;

		/// <summary>
		/// Indices into cbNormallyOpen; IsInverted and UpdateSensorConfig both use them, so they
		/// stay consistent with each other.
		/// </summary>
		private int IDX_NOT_INVERTED = 1;
		private int IDX_INVERTED = 0;

		/// <summary>
		/// Setting the device type rebuilds the switch type list and the LED controls, since both
		/// depend on it.
		/// </summary>
		public CyvetiaDeviceType DeviceType {
			get { return m_Type; }
			set {
				m_Type = value;
				UpdateSwitchOptions();
			}
		}

		/// <summary>
		/// Changing the slave type re-runs SetVersionActions, which refreshes LED visibility; the
		/// switch type list is not rebuilt here.
		/// </summary>
		public byte SlaveType {
			get { return _slaveType; }
			set {
				_slaveType = value;
				SetVersionActions();
			}
		}

		public bool IsReadOnly {
			get { return _IsReadOnly; }
			set { _IsReadOnly = value; }
		}

		private void UpdateSwitchOptions () {
			PopulateSwitchOptions();

			SetLedVisible();
		}

		public RenleLio.Comms Cyvetia {
			set { m_Cyvetia = value; }
		}

		/// <summary>
		/// The address used by the Advanced, Sequences and Profile Seq buttons and by
		/// SwitchProfileSequenceWriteToDevice.
		/// </summary>
		public byte ShortAddress {
			get { return m_Address; }
			set { m_Address = value; }
		}

		/// <summary>
		/// Only profile 0 shows the Advanced and Sequences buttons; any other profile hides them.
		/// </summary>
		public byte Profile {
			get {
				return m_Profile;
			}
			set {
				m_Profile = value;
				if ( m_Profile == 0 ) {
					cmdAdvanced.Visible = true;
					cmdSequence.Visible = true;
				} else {
					cmdAdvanced.Visible = false;
					cmdSequence.Visible = false;
				}
			}
		}

		/// <summary>
		/// Stored before SetVersionActions runs; it also gates the brightness scaling at 261 and
		/// the power-on mode at 0x0200.
		/// </summary>
		public int VersionNumber {
			set {
				m_VersionNumber = value;
				SetVersionActions();
			}
			get {
				return m_VersionNumber;
			}
		}

		public RenleLio.ECGs DALILine {
			set { m_DALILine = value; }
			get { return m_DALILine; }
		}

		public bool Dirty {
			set { m_Dirty = value; }
			get { return m_Dirty; }
		}

		public bool ProfileSequenceDirty {
			set { m_ProfileSequenceDirty = value; }
			get { return m_ProfileSequenceDirty; }
		}

		/// <summary>
		/// Returns the Id of the bound SwitchType, or -1 when nothing is selected.
		/// </summary>
		public int SelectedSwitchType {
			get {
				return cbSwitchType.SelectedValue != null ? (int)cbSwitchType.SelectedValue : -1;
			}
		}

		/// <summary>
		/// Id 7 is shared by two list entries, so the Description text decides between presence and
		/// absence; any other device type gives false.
		/// </summary>
		public bool IsPresenceSensor {
			get {
				if ( this.DeviceType == CyvetiaDeviceType.DC0402 ) {
					SwitchType selItem = (SwitchType)cbSwitchType.SelectedItem;
					return (selItem == null || selItem.Id != 7)
						? false
						: selItem.Description.Equals("Sensor Presence");
				}
				return false;
			}
		}

		public bool IsAbsenceSensor {
			get {
				if ( DeviceType == CyvetiaDeviceType.DC0402 ) {
					SwitchType selItem = (SwitchType)cbSwitchType.SelectedItem;

					return (selItem == null || selItem.Id != 7)
					? false
					: selItem.Description.Equals("Sensor Absence");
				}
				return false;
			}
		}

		/// <summary>
		/// True only for DC0402 devices with the first connection-type entry selected.
		/// </summary>
		public bool IsInverted {
			get {
				return ( this.DeviceType == CyvetiaDeviceType.DC0402 ) && (cbNormallyOpen.SelectedIndex == IDX_INVERTED);
			}
		}

		/// <summary>
		/// Re-enables the sequence and toggle controls and then refreshes LED visibility, so any
		/// call leaves them enabled.
		/// </summary>
		public void SetVersionActions () {
			chkDisableToggleOn.Enabled = true;
			cboOverrideMode.Enabled = true;
			cboOverrideSequence.Enabled = true;
			cboSequenceTrigger.Enabled = true;
			lbOverrideMode.Enabled = true;
			lbOverrideSequence.Enabled = true;
			lbProfileSequence.Enabled = true;
			cmdProfileSequence.Enabled = true;

			SetLedVisible();
		}

		/// <summary>
		/// Passes versionOk through, except that switch 1 on slave type 1 always gets false;
		/// UpdateDisplayOptions uses it to show or hide chkOnAndUp.
		/// </summary>
		private bool IsOnandVisable (bool versionOk) {
			bool visible = versionOk;
			if ( visible && ( m_SwitchNo == 1 ) && ( _slaveType == (byte)1 ) )
			{
				visible = false;
			}
			return visible;
		}

		/// <summary>
		/// True for switch 0, or for switch 1 when the slave type is 0; Master devices show LED
		/// controls only in this case.
		/// </summary>
		private bool IsMasterOrLedSlave () {
			if ( ( m_SwitchNo == 0 ) || ( ( m_SwitchNo == 1 ) && ( _slaveType == 0 ) ) ) {
				return true;
			}

			return false;
		}

		/// <summary>
		/// Each device type sets the LED controls on its own branch: DC0402 and Aux hide all of
		/// them, Master shows them only when IsMasterOrLedSlave is true and loads the full mode
		/// list, and SingleSwitch shows brightness and mode but never color and loads the older
		/// mode list.
		/// </summary>
		public void SetLedVisible () {
			UIHelper h = new UIHelper();

			if ( m_Type == CyvetiaDeviceType.DC0402 ) {
				numLEDBrightness.Visible = false;
				cbLEDMode.Visible = false;
				lbLEDBrightness.Visible = false;
				lbLEDMode.Visible = false;

				cbLEDColor.Visible = false;
				lbLEDColor.Visible = false;
			}

			if ( m_Type == CyvetiaDeviceType.Master ) {
				bool ShowLED = IsMasterOrLedSlave();

				numLEDBrightness.Visible = ShowLED;
				cbLEDMode.Visible = ShowLED;
				lbLEDBrightness.Visible = ShowLED;
				lbLEDMode.Visible = ShowLED;

				cbLEDColor.Visible = ShowLED;
				lbLEDColor.Visible = ShowLED;

				h.PrimeFullLEDModes(cbLEDMode);
			}


			if ( m_Type == CyvetiaDeviceType.SingleSwitch ) {
				numLEDBrightness.Visible = true;
				cbLEDMode.Visible = true;
				lbLEDBrightness.Visible = true;
				lbLEDMode.Visible = true;

				cbLEDColor.Visible = false;
				lbLEDColor.Visible = false;
				h.PrimeOldLEDModes(cbLEDMode);
			}

			if ( m_Type == CyvetiaDeviceType.Aux ) {
				numLEDBrightness.Visible = false;
				cbLEDMode.Visible = false;
				lbLEDBrightness.Visible = false;
				lbLEDMode.Visible = false;

				cbLEDColor.Visible = false;
				lbLEDColor.Visible = false;
			}

			// set LED mode
			try {
				// Reselects the cached mode in the list just primed; if that tag is not in it, the
				// first entry is chosen.
				UIHelper.SetTagIndex(cbLEDMode, _ledMode);
			}
			catch ( Exception ) {
				// not found.  
				cbLEDMode.SelectedIndex = 0;
			}
		}

		/// <summary>
		/// Applies only to switch 1: slave types 0 and 1 select type 2, slave type 2 selects type
		/// 8, and any other value leaves the selection alone.
		/// </summary>
		public void PrimeDefaultSwitchType () {
			if ( m_SwitchNo == 1 ) {
				switch ( _slaveType ) {
					case 0:
						SwitchType.SetSwitchType(cbSwitchType, 2);
						break;
					case 1:
						SwitchType.SetSwitchType(cbSwitchType, 2);
						break;
					case 2:
						SwitchType.SetSwitchType(cbSwitchType, 8);
						break;
					default:
						break;
				}
			}
		}


		/// <summary>
		/// Sensor types are offered only for DC0402 devices, and the slave type is passed only for
		/// switch 1; other switches are listed as NOT_PRESENT.
		/// </summary>
		public void PopulateSwitchOptions () {
			bool optionIncludesSensors = this.DeviceType == CyvetiaDeviceType.DC0402;
			RenleLio.Comms.SLAVE_TYPE switchOptionType = this.m_SwitchNo == 1 ? (RenleLio.Comms.SLAVE_TYPE)_slaveType : RenleLio.Comms.SLAVE_TYPE.NOT_PRESENT;

			// Unbinding first clears the old items so the member names can be set before the new
			// list is bound; callers reselect a type afterwards.
			cbSwitchType.DataSource = null;
			cbSwitchType.DisplayMember = "Description";
			cbSwitchType.ValueMember = "Id";

			_SwitchTypes = SwitchType.GetSwitchesList(optionIncludesSensors, this.VersionNumber, switchOptionType);
			cbSwitchType.DataSource = _SwitchTypes;

		}


		/// <summary>
		/// Order matters: the controls must exist before the list is bound, and a switch type must
		/// be selected before UpdateDisplayOptions and PopulateDefaultActions read it.
		/// </summary>
		public SwitchControl () {
			UIHelper h = new UIHelper();

			InitializeComponent();

			PopulateSwitchOptions();

			SwitchType.SetSwitchType(cbSwitchType, 0);
			// Picks the first connection type so IsInverted has a selection to test.
			cbNormallyOpen.SelectedIndex = 0;

			UpdateDisplayOptions();
			PopulateDefaultActions();

			//set actions
			h.PrimeTargets(cbSwitchTarget1);
			h.PrimeTargets(cbSwitchTarget2);
			h.PrimeTargets(cbSwitchTarget3);
			h.PrimeTargets(cbSwitchTarget4);
			// Target 1 starts on index 1 and the others on index 2, and then each address list is
			// set up with address 0.
			cbSwitchTarget1.SelectedIndex = 1;
			cbSwitchTarget2.SelectedIndex = 2;
			cbSwitchTarget3.SelectedIndex = 2;
			cbSwitchTarget4.SelectedIndex = 2;
			h.SetAddressType(cbSwitchTarget1, cbSwitchTargetAddr1, 0);
			h.SetAddressType(cbSwitchTarget2, cbSwitchTargetAddr2, 0);
			h.SetAddressType(cbSwitchTarget3, cbSwitchTargetAddr3, 0);
			h.SetAddressType(cbSwitchTarget4, cbSwitchTargetAddr4, 0);

			// Puts the three override combo boxes on their first entries.
			PrimeOverrideMode();
		}

		public byte SwitchNo {
			set { m_SwitchNo = value; }
			get { return m_SwitchNo; }
		}


		private void cbSwitchType_SelectedIndexChanged (object sender, EventArgs e) {
		}

		/// <summary>
		/// Only a change made through the drop-down marks the control dirty and rebuilds the
		/// visible options and action lists.
		/// </summary>
		private void cbSwitchType_DropDownClosed ( object sender, EventArgs e ) {
			FlagAsDirty();
			UpdateDisplayOptions();
			PopulateDefaultActions();
		}

		/// <summary>
		/// Refills the first address list for the chosen target kind; the three methods after it do
		/// the same for targets 2 to 4.
		/// </summary>
		private void cbSensorTarget1_SelectedIndexChanged ( object sender, EventArgs e ) {
			UIHelper h = new UIHelper();

			h.PrimeAddressOptions(cbSwitchTargetAddr1, (byte)cbSwitchTarget1.SelectedIndex, 0);
		}

		private void cbSensorTarget2_SelectedIndexChanged ( object sender, EventArgs e ) {
			UIHelper h = new UIHelper();

			h.PrimeAddressOptions(cbSwitchTargetAddr2, (byte)cbSwitchTarget2.SelectedIndex, 0);
		}

		private void cbSensorTarget3_SelectedIndexChanged ( object sender, EventArgs e ) {
			UIHelper h = new UIHelper();

			h.PrimeAddressOptions(cbSwitchTargetAddr3, (byte)cbSwitchTarget3.SelectedIndex, 0);
		}

		private void cbSensorTarget4_SelectedIndexChanged ( object sender, EventArgs e ) {
			UIHelper h = new UIHelper();

			h.PrimeAddressOptions(cbSwitchTargetAddr4, (byte)cbSwitchTarget4.SelectedIndex, 0);
		}

		/// <summary>
		/// The action byte is whatever numActionValue1 holds; this handler copies the chosen tag's
		/// value into it and shows the box only when the tag asks for an extra value. The three
		/// handlers below work the same way for actions 2 to 4.
		/// </summary>
		private void cbAction1_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();
			UIHelper h = new UIHelper();
			ActionTag tag = (ActionTag)cbAction1.SelectedItem;

			Console.WriteLine(tag.Text + ":" + tag.TagValue.ToString() + ":" + tag.Extra.ToString());
			numActionValue1.Visible = tag.Extra;
			numActionValue1.Value = tag.TagValue;
		}

		private void cbAction2_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();
			UIHelper h = new UIHelper();
			ActionTag tag = (ActionTag)cbAction2.SelectedItem;

			Console.WriteLine(tag.Text + ":" + tag.TagValue.ToString() + ":" + tag.Extra.ToString());
			numActionValue2.Visible = tag.Extra;
			numActionValue2.Value = tag.TagValue;
		}

		private void cbAction3_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();
			UIHelper h = new UIHelper();
			ActionTag tag = (ActionTag)cbAction3.SelectedItem;

			Console.WriteLine(tag.Text + ":" + tag.TagValue.ToString() + ":" + tag.Extra.ToString());
			numActionValue3.Visible = tag.Extra;
			numActionValue3.Value = tag.TagValue;
		}

		private void cbAction4_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();
			UIHelper h = new UIHelper();
			ActionTag tag = (ActionTag)cbAction4.SelectedItem;

			Console.WriteLine(tag.Text + ":" + tag.TagValue.ToString() + ":" + tag.Extra.ToString());
			numActionValue4.Visible = tag.Extra;
			numActionValue4.Value = tag.TagValue;
		}

		/// <summary>
		/// forceSwitchType lets SwitchConfigSet lay out the controls for a type read from the
		/// device before the combo box holds it; otherwise the selected Id is used, with 0 when
		/// nothing is selected.
		/// </summary>
		public void UpdateDisplayOptions ( int forceSwitchType = -1 ) {
			UIHelper h = new UIHelper();

			int switchType;
			if ( forceSwitchType >= 0 ) {
				switchType = forceSwitchType;
			} else {
				switchType = ( cbSwitchType.SelectedValue == null ) ? 0 : (int)cbSwitchType.SelectedValue;
			}

			// All actions are enabled first, so only types 8 and 9 end up with them disabled.
			cbAction1.Enabled = true;
			cbAction2.Enabled = true;
			cbAction3.Enabled = true;
			cbAction4.Enabled = true;

			// Types with no case here keep whatever visibility the previous call left.
			switch ( switchType ) {
				case 0:
					chkOnAndUp.Enabled = false;
					chkOnAndUp.Visible = false;
					chkDisableToggleOn.Visible = false;

					lbSensorType.Visible = false;
					cbNormallyOpen.Visible = false;

					cbAction1.Visible = true;
					cbAction2.Visible = true;
					cbAction3.Visible = true;
					cbAction4.Visible = true;
					break;

				case 1:
					chkOnAndUp.Enabled = false;
					chkOnAndUp.Visible = false;
					chkDisableToggleOn.Visible = true;

					lbSensorType.Visible = false;
					cbNormallyOpen.Visible = false;

					cbAction1.Visible = true;
					cbAction2.Visible = true;
					cbAction3.Visible = true;
					cbAction4.Visible = false;
					break;

				case 2:
					bool onAndUp = IsOnandVisable(true);
					chkOnAndUp.Enabled = ( onAndUp );
					chkOnAndUp.Visible = ( onAndUp );

					// When the dim-up box is hidden it is forced on, so the value written for this
					// type is fixed.
					if ( !onAndUp ) {
						chkOnAndUp.Checked = true;
					}

					chkDisableToggleOn.Visible = false;
					chkDisableToggleOn.Checked = true;

					lbSensorType.Visible = false;
					cbNormallyOpen.Visible = false;

					cbAction1.Visible = true;
					cbAction2.Visible = true;
					cbAction3.Visible = true;
					cbAction4.Visible = true;
					break;

				case 4:
					chkOnAndUp.Enabled = false ;
					chkOnAndUp.Visible = false;
					chkDisableToggleOn.Visible = false;

					lbSensorType.Visible = false;
					cbNormallyOpen.Visible = false;

					cbAction1.Visible = true;
					cbAction2.Visible = true;
					cbAction3.Visible = false;
					cbAction4.Visible = false;
					break;

				case 3:
					bool dimScene = IsOnandVisable(true);
					chkOnAndUp.Enabled = ( dimScene );
					chkOnAndUp.Visible = ( dimScene );
					// Unlike types 2 and 8, a hidden box is forced off for this type.
					if ( !dimScene ) {
						chkOnAndUp.Checked = false;
					}

					chkDisableToggleOn.Visible = true;

					lbSensorType.Visible = false;
					cbNormallyOpen.Visible = false;

					cbAction1.Visible = true;
					cbAction2.Visible = true;
					cbAction3.Visible = true;
					cbAction4.Visible = true;
					break;
                    
				case 7:
					chkOnAndUp.Enabled = false;
					chkOnAndUp.Visible = false;
					chkDisableToggleOn.Visible = false;

					lbSensorType.Visible = true;
					cbNormallyOpen.Visible = true;

					cbAction1.Visible = true;
					cbAction2.Visible = true;
					cbAction3.Visible = false;
					cbAction4.Visible = false;
					break;

				case 9:
					chkOnAndUp.Enabled = false;
					chkOnAndUp.Visible = false;
					chkDisableToggleOn.Visible = true;

					lbSensorType.Visible = false;
					cbNormallyOpen.Visible = false;

					cbAction1.Visible = true;
					cbAction2.Visible = true;
					cbAction3.Visible = true;
					cbAction4.Visible = true;

					cbAction1.Enabled = false;
					cbAction2.Enabled = false;
					cbAction3.Enabled = false;
					cbAction4.Enabled = false;
					break;
				case 8:
					bool enhancedMemory = IsOnandVisable(true);
					chkOnAndUp.Enabled = enhancedMemory;
					chkOnAndUp.Visible = enhancedMemory;

					if ( !enhancedMemory ) {
						chkOnAndUp.Checked = true;
					}

					chkDisableToggleOn.Visible = false;

					lbSensorType.Visible = false;
					cbNormallyOpen.Visible = false;

					cbAction1.Visible = true;
					cbAction2.Visible = true;
					cbAction3.Visible = true;
					cbAction4.Visible = true;

					cbAction1.Enabled = false;
					cbAction2.Enabled = false;
					cbAction3.Enabled = false;
					cbAction4.Enabled = false;
					break;
			}
		}

		/// <summary>
		/// Loads the lists of allowed actions for each switch type; the numbers passed to
		/// PrimeAction_FullList are the default action values, e.g. 5 for action 1 and 0xFF for the
		/// other three on type 0.
		/// </summary>
		public void PopulateDefaultActions ( int forceSwitchType = -1 ) {
			UIHelper h = new UIHelper();
			int switchType;
			if ( forceSwitchType >= 0 ) {
				switchType = forceSwitchType;
			} else {
				switchType = ( cbSwitchType.SelectedValue == null ) ? 0 : (int)cbSwitchType.SelectedValue;
			}

			switch ( switchType ) {
				case 0:
					h.PrimeAction_FullList(cbAction1, 5);
					h.PrimeAction_FullList(cbAction2, 0xFF);
					h.PrimeAction_FullList(cbAction3, 0xFF);
					h.PrimeAction_FullList(cbAction4, 0xFF);
					break;

				case 1:
					h.PrimeAction_FullList(cbAction1, 5);
					h.PrimeAction_FullList(cbAction2, 0x00);
					h.PrimeAction_DeviceType(cbAction3);
					h.PrimeAction_DeviceType(cbAction4);
					break;

				case 2:
					h.PrimeAction_DimmerOn(cbAction1);
					h.PrimeAction_DimmerOff(cbAction2);
					h.PrimeAction_DimmerUp(cbAction3);
					h.PrimeAction_DimmerDown(cbAction4);
					break;
				case 8:
					h.PrimeAction_DimmerOn(cbAction1);
					h.PrimeAction_DimmerOff(cbAction2);
					h.PrimeAction_DimmerUp(cbAction3);
					h.PrimeAction_DimmerDown(cbAction4);
					break;

				case 3:
					h.PrimeAction_MemoryDimmerOn(cbAction1);
					h.PrimeAction_DimmerOff(cbAction2);
					h.PrimeAction_DimmerUp(cbAction3);
					h.PrimeAction_DimmerDown(cbAction4);
					break;
                
				// Type 7 primes only actions 1 and 2; actions 3 and 4 keep their previous lists,
				// and UpdateDisplayOptions hides them for this type.
				case 7:
					h.PrimeAction_FullList(cbAction1, 5);
					h.PrimeAction_FullList(cbAction2, 25);
					break;

				case 4:
					h.PrimeAction_FullList(cbAction1, 5);
					h.PrimeAction_FullList(cbAction2, 0x00);
					h.PrimeAction_DeviceType(cbAction3);
					h.PrimeAction_DeviceType(cbAction4);
					break;

				case 9:
					h.PrimeAction_MemoryDimmerOn(cbAction1);
					h.PrimeAction_DimmerOff(cbAction2);
					h.PrimeAction_DimmerUp(cbAction3);
					h.PrimeAction_DimmerDown(cbAction4);
					break;
			}
		}


		/// <summary>
		/// Reads the four target bytes for this switch and profile and splits each into a kind and
		/// address through SetAddressType.
		/// </summary>
		public void SwitchTargetsReadFromDevice ( byte Address, bool bExtended, byte btProfile ) {
			byte Target1 = 0, Target2 = 0, Target3 = 0, Target4 = 0;
			UIHelper h = new UIHelper();

			m_Cyvetia.SwitchSelectSet(Address, bExtended, m_SwitchNo);
			m_Cyvetia.SensorTargetsRead(Address, btProfile, bExtended, ref Target1, ref Target2, ref Target3, ref Target4);
			Console.WriteLine("Targets : " + Target1.ToString() + " : " + Target2.ToString() + " : " + Target3.ToString() + " : " + Target4.ToString());
			h.SetAddressType(cbSwitchTarget1, cbSwitchTargetAddr1, Target1);
			h.SetAddressType(cbSwitchTarget2, cbSwitchTargetAddr2, Target2);
			h.SetAddressType(cbSwitchTarget3, cbSwitchTargetAddr3, Target3);
			h.SetAddressType(cbSwitchTarget4, cbSwitchTargetAddr4, Target4);
		}

		/// <summary>
		/// Builds the bytes from the controls first, then selects the switch and writes all four
		/// targets in one call.
		/// </summary>
		public void SwitchTargetsWriteToDevice ( byte Address, bool bExtended, byte btProfile ) {
			UIHelper h = new UIHelper();
			byte Target1 = 0, Target2 = 0, Target3 = 0, Target4 = 0;

			this.SwitchTargetsGet(out Target1, out Target2, out Target3, out Target4);

			m_Cyvetia.SwitchSelectSet(Address, bExtended, m_SwitchNo);
			m_Cyvetia.SensorTargetsWrite(Address, btProfile, bExtended, Target1, Target2, Target3, Target4);
		}

		public void SwitchTargetsGet ( out byte Target1, out byte Target2, out byte Target3, out byte Target4 ) {
			UIHelper h = new UIHelper();

			Target1 = h.ExtractTarget(cbSwitchTarget1, cbSwitchTargetAddr1);
			Target2 = h.ExtractTarget(cbSwitchTarget2, cbSwitchTargetAddr2);
			Target3 = h.ExtractTarget(cbSwitchTarget3, cbSwitchTargetAddr3);
			Target4 = h.ExtractTarget(cbSwitchTarget4, cbSwitchTargetAddr4);
		}

		public void SwitchTargetsSet ( byte Target1, byte Target2, byte Target3, byte Target4 ) {
			UIHelper h = new UIHelper();

			h.SetAddressType(cbSwitchTarget1, cbSwitchTargetAddr1, Target1);
			h.SetAddressType(cbSwitchTarget2, cbSwitchTargetAddr2, Target2);
			h.SetAddressType(cbSwitchTarget3, cbSwitchTargetAddr3, Target3);
			h.SetAddressType(cbSwitchTarget4, cbSwitchTargetAddr4, Target4);
		}

		/// <summary>
		/// Selects the switch, then reads type, advanced function, LED brightness and LED mode in
		/// turn and hands them to SwitchConfigSet to decode.
		/// </summary>
		public void SwitchConfigReadFromDevice ( byte Address, bool bExtended, byte btProfile ) {
			UIHelper h = new UIHelper();

			m_Cyvetia.SwitchSelectSet(Address, bExtended, m_SwitchNo);

			byte SwitchType = m_Cyvetia.SwitchFunctionRead(Address, bExtended, btProfile);
			Console.WriteLine("*** Switch Type: " + SwitchType + " SwNo:" + m_SwitchNo);
			byte AdvancedFunction = m_Cyvetia.SwitchAdvancedFunctionRead(Address, bExtended, btProfile);
			byte LEDBrightness = m_Cyvetia.SwitchLEDBrightnessRead(Address, bExtended, btProfile);
			byte LEDMode = m_Cyvetia.SwitchLEDModeRead(Address, bExtended, btProfile);

			SwitchConfigSet(SwitchType, AdvancedFunction, LEDBrightness, LEDMode);
		}

		public void SwitchConfigWriteToDevice ( byte Address, bool bExtended, byte btProfile ) {
			UIHelper h = new UIHelper();
			byte SwitchType = 0, AdvancedFunction = 0, LEDBrightness = 0, LEDMode = 0;

			m_Cyvetia.SwitchSelectSet(Address, bExtended, m_SwitchNo);
			this.SwitchConfigGet(out SwitchType, out AdvancedFunction, out LEDBrightness, out LEDMode);
			m_Cyvetia.SwitchFunctionWrite(Address, bExtended, btProfile, SwitchType);
			m_Cyvetia.SwitchAdvancedFunctionWrite(Address, bExtended, btProfile, AdvancedFunction);
			m_Cyvetia.SwitchLEDBrightnessWrite(Address, bExtended, btProfile, LEDBrightness);
			m_Cyvetia.SwitchLEDModeWrite(Address, bExtended, btProfile, LEDMode);
		}

		/// <summary>
		/// The five bytes come from the single-sequence dialog and are written with m_Address; the
		/// Address and bExtended arguments are not passed on.
		/// </summary>
		public void SwitchProfileSequenceWriteToDevice ( byte Address, bool bExtended, byte btProfile ) {
			byte Action1, Seq1Delay, Action2, Seq2Delay, Action3;

			this.GetProfileSeqence(out Action1, out Seq1Delay, out Action2, out Seq2Delay, out Action3);
			m_Cyvetia.ProfileSequenceWrite(m_Address, btProfile, Action1, Seq1Delay, Action2, Seq2Delay, Action3);
		}



		/// <summary>
		/// Reverses SwitchConfigSet: builds the four device bytes from the controls.
		/// </summary>
		public void SwitchConfigGet ( out byte SwitchType, out byte AdvancedFunction, out byte LEDBrightness, out byte LEDMode ) {
			SwitchType = Convert.ToByte(cbSwitchType.SelectedValue);
			// Switch 1 on slave type 2 is always written as type 8, whatever the combo box shows.
			if ( ( _slaveType == 2 ) && ( m_SwitchNo == 1 ) ) {
				SwitchType = 8;
			}
			AdvancedFunction = (byte)numAdvancedFunction.Value;
			// The flag index goes into the top two bits and the sequence number into the low six;
			// e.g. sequence 5 with flag index 2 gives 5 + (2 << 6) = 133.
			byte SeqFlags = (byte)(cboSeqFlags.SelectedIndex);
			SeqFlags <<= 6;
			AdvancedFunction = (byte)( AdvancedFunction + SeqFlags );

			LEDBrightness = (byte)numLEDBrightness.Value;
			// From version 261 the 0 to 20 spin value is scaled to a byte: 10 becomes 120, and 20
			// gives 240, which is raised to 255.
			if ( m_VersionNumber >= 261 ) {
				LEDBrightness *= 12;
				if ( LEDBrightness >= 240 ) {
					LEDBrightness = 255;
				}
			}
			LEDMode = UIHelper.GetTagValue(cbLEDMode, 0);
		}

		/// <summary>
		/// Stores the LED mode first so SetLedVisible can reselect it later, and lays out the
		/// controls with the given type before selecting it, since the combo box may still hold the
		/// old one.
		/// </summary>
		public void SwitchConfigSet ( byte switchType, byte AdvancedFunction, byte LEDBrightness, byte LEDMode ) {
			_ledMode = LEDMode;
			UpdateDisplayOptions(switchType);
			PopulateDefaultActions(switchType);

			try {
				// If the type cannot be selected, type 0 is chosen instead.
				SwitchType.SetSwitchType(cbSwitchType, switchType);
			}
			catch ( Exception ) {
				SwitchType.SetSwitchType(cbSwitchType, 0);
			}

			try {
				// Splits the byte packed by SwitchConfigGet: 133 gives sequence 133 & 0x3F = 5 and
				// flag index (133 & 0xC0) >> 6 = 2.
				byte Sequence = (byte)( AdvancedFunction & 0x3F );
				byte SeqFlags = (byte)( AdvancedFunction & 0xC0 );
				SeqFlags >>= 6;
				numAdvancedFunction.Value = Sequence;
				cboSeqFlags.SelectedIndex = SeqFlags;
			}
			catch ( Exception ) {
				// NumericUpDown throws when a value is above its Maximum, so an out-of-range
				// sequence is shown as 0.
				numAdvancedFunction.Value = 0;
			}

			try {
				// Inverse of the scaling in SwitchConfigGet: 120 / 12 = 10, and 255 / 12 = 21 is
				// clamped to 20. Older versions use the raw byte, and a value above 20 makes the
				// spin box throw, giving 0.
				if ( m_VersionNumber >= 261 ) {
					LEDBrightness /= 12;
					if ( LEDBrightness >= 20 ) {
						LEDBrightness = 20;
					}
				}
				numLEDBrightness.Value = LEDBrightness;
			}
			catch ( Exception ) {
				numLEDBrightness.Value = 0;
			}

			// set LED mode
			try {
				UIHelper.SetTagIndex(cbLEDMode, _ledMode);
			}
			catch ( Exception ) {
				cbLEDMode.SelectedIndex = 0;
			}
		}


		/// <summary>
		/// Only the numeric boxes are read; the combo boxes matter because their selection handlers
		/// copied the tag value into these boxes.
		/// </summary>
		public void SwitchActionsGet ( out byte Action1, out byte Action2, out byte Action3, out byte Action4 ) {
			UIHelper h = new UIHelper();
			ActionTag tag;

			tag = (ActionTag)cbAction1.SelectedItem;
			Action1 = (byte)( numActionValue1.Value );

			Action2 = (byte)( numActionValue2.Value );

			Action3 = (byte)( numActionValue3.Value );

			Action4 = (byte)( numActionValue4.Value );
		}

		/// <summary>
		/// ActionSelectindex matches each byte to an entry and value box; on switch type 1 action 3
		/// is matched through ActionToggleSelectindex instead.
		/// </summary>
		public void SwitchActionsSet ( byte Action1, byte Action2, byte Action3, byte Action4 ) {
			UIHelper h = new UIHelper();

			h.ActionSelectindex(cbAction1, numActionValue1, Action1);
			h.ActionSelectindex(cbAction2, numActionValue2, Action2);
			if ( ( cbSwitchType.SelectedValue != null ) && ( (int)cbSwitchType.SelectedValue == 1 ) ) {
				h.ActionToggleSelectindex(cbAction3, numActionValue3, Action3);
			} else {
				h.ActionSelectindex(cbAction3, numActionValue3, Action3);
			}
			h.ActionSelectindex(cbAction4, numActionValue4, Action4);
		}

		public void SwitchActionsReadFromDevice ( byte Address, bool bExtended, byte btProfile ) {
			byte Action1 = 0, Action2 = 0, Action3 = 0, Action4 = 0;
			UIHelper h = new UIHelper();

			// The action lists must match the current switch type before the device bytes are
			// matched against them.
			PopulateDefaultActions();

			m_Cyvetia.SwitchSelectSet(Address, bExtended, m_SwitchNo);
			Action1 = m_Cyvetia.SwitchActionRead(Address, bExtended, btProfile, RenleLio.ETSwitches.SWITCH_ACTION_1);
			Action2 = m_Cyvetia.SwitchActionRead(Address, bExtended, btProfile, RenleLio.ETSwitches.SWITCH_ACTION_2);
			Action3 = m_Cyvetia.SwitchActionRead(Address, bExtended, btProfile, RenleLio.ETSwitches.SWITCH_ACTION_3);
			Action4 = m_Cyvetia.SwitchActionRead(Address, bExtended, btProfile, RenleLio.ETSwitches.SWITCH_ACTION_4);

			SwitchActionsSet(Action1, Action2, Action3, Action4);
		}

		/// <summary>
		/// Selects the switch, reads the four bytes from the value boxes, and writes each action
		/// slot separately.
		/// </summary>
		public void SwitchActionsWriteToDevice ( byte Address, bool bExtended, byte btProfile ) {
			UIHelper h = new UIHelper();
			byte Action1 = 0, Action2 = 0, Action3 = 0, Action4 = 0;

			m_Cyvetia.SwitchSelectSet(Address, bExtended, m_SwitchNo);
			SwitchActionsGet(out Action1, out Action2, out Action3, out Action4);
			m_Cyvetia.SwitchActionWrite(Address, bExtended, btProfile, RenleLio.ETSwitches.SWITCH_ACTION_1, Action1);
			m_Cyvetia.SwitchActionWrite(Address, bExtended, btProfile, RenleLio.ETSwitches.SWITCH_ACTION_2, Action2);
			m_Cyvetia.SwitchActionWrite(Address, bExtended, btProfile, RenleLio.ETSwitches.SWITCH_ACTION_3, Action3);
			m_Cyvetia.SwitchActionWrite(Address, bExtended, btProfile, RenleLio.ETSwitches.SWITCH_ACTION_4, Action4);
		}

		/// <summary>
		/// Only stores the values; nothing is sent to the device here.
		/// </summary>
		public void SwitchTimingSet ( byte Deboune, byte ShortPress, byte LongPressStart, byte LongPressRepeat, byte ReleaseDebounce, byte MaxShortTime ) {
			m_Deboune = Deboune;
			m_ShortPress = ShortPress;
			m_LongPressStart = LongPressStart;
			m_LongPressRepeat = LongPressRepeat;
			m_ReleaseDebounce = ReleaseDebounce;
			m_MaxShortTime = MaxShortTime;
		}

		public void SwitchTimingGet ( out byte Deboune, out byte ShortPress, out byte LongPressStart, out byte LongPressRepeat, out byte ReleaseDebounce, out byte MaxShortTime ) {
			Deboune = m_Deboune;
			ShortPress = m_ShortPress;
			LongPressStart = m_LongPressStart;
			LongPressRepeat = m_LongPressRepeat;
			ReleaseDebounce = m_ReleaseDebounce;
			MaxShortTime = m_MaxShortTime;
		}

		/// <summary>
		/// When connected, the timing (and from version 0x0200 the power-on mode) is read into the
		/// fields before the dialog opens; otherwise the stored values are shown. On OK with
		/// changes the fields are updated, and written back only if the device is still connected.
		/// </summary>
		private void cmdAdvanced_Click ( object sender, EventArgs e ) {
			dlgSwitchAdvanced dlg = new dlgSwitchAdvanced();

			if ( m_Cyvetia.IsConnected() ) {
				m_Cyvetia.SwitchSelectSet(m_Address, true, m_SwitchNo);
				m_Cyvetia.SwitchTimingRead(m_Address, ref m_Deboune, ref m_ShortPress, ref m_LongPressStart, ref m_LongPressRepeat, ref m_ReleaseDebounce, ref m_MaxShortTime);

				if ( m_VersionNumber >= 0x0200 ) {
					m_PowerOnMode = m_Cyvetia.SwitchPowerOnModeRead(this.m_Address);
				}
			}
			dlg.Version = m_VersionNumber;

			dlg.Prime(m_Deboune, m_ShortPress, m_LongPressStart, m_LongPressRepeat, m_ReleaseDebounce, m_MaxShortTime, m_PowerOnMode);
			if ( dlg.ShowDialog() == DialogResult.OK ) {
				if ( dlg.Dirty ) {
					dlg.Extract(out m_Deboune, out m_ShortPress, out m_LongPressStart, out m_LongPressRepeat, out m_ReleaseDebounce, out m_MaxShortTime, out m_PowerOnMode);

					if ( m_Cyvetia.IsConnected() ) {
						m_Cyvetia.SwitchSelectSet(m_Address, true, m_SwitchNo);
						m_Cyvetia.SwitchTimingWrite(m_Address, m_Deboune, m_ShortPress, m_LongPressStart, m_LongPressRepeat, m_ReleaseDebounce, m_MaxShortTime);
						if ( m_VersionNumber >= 0x0200 ) {
							m_Cyvetia.SwitchPowerOnModeWrite(this.m_Address, m_PowerOnMode);
						}
					}
				}
			}
		}

		/// <summary>
		/// Passes straight through to the shared sequence dialog, so sequences can be loaded or
		/// read back without opening it.
		/// </summary>
		public void SetSeqence ( byte SeqID, byte Action1, byte Delay1, byte Action2, byte Delay2, byte Action3 ) {
			dlgSeq.SetSeqence(SeqID, Action1, Delay1, Action2, Delay2, Action3);
		}

		public void GetSeqence ( byte SeqID, out byte Action1, out byte Delay1, out byte Action2, out byte Delay2, out byte Action3 ) {
			dlgSeq.GetSeqence(SeqID, out Action1, out Delay1, out Action2, out Delay2, out Action3);
		}

		/// <summary>
		/// The dialog gets the current comms, address and version before it opens, and the control
		/// is marked dirty only when it closes with OK and reports a change.
		/// </summary>
		private void cmdSequence_Click ( object sender, EventArgs e ) {
			dlgSeq.Cyvetia = m_Cyvetia;
			dlgSeq.ShortAddress = m_Address;
			dlgSeq.VersionNumber = m_VersionNumber;

			dlgSeq.Prime(0);
			if ( dlgSeq.ShowDialog() == DialogResult.OK ) {
				if ( dlgSeq.Dirty ) {
					FlagAsDirty();
				}
			}
		}

		/// <summary>
		/// Shared Click handler for the sequence, brightness and action value spin boxes.
		/// </summary>
		private void numAdvancedFunction_Click ( object sender, EventArgs e ) {
			FlagAsDirty();
		}

		/// <summary>
		/// Shared by all four address lists.
		/// </summary>
		private void cbSwitchTargetAddr1_DropDownClosed ( object sender, EventArgs e ) {
			FlagAsDirty();
		}

		private void PrimeOverrideMode () {
			cboOverrideMode.SelectedIndex = 0;
			cboSequenceTrigger.SelectedIndex = 0;
			cboOverrideSequence.SelectedIndex = 0;
		}

		/// <summary>
		/// Selects the index whose byte in m_OverrideRange matches; e.g. 0xFF selects index 1, and
		/// any byte not in the table falls back to index 0.
		/// </summary>
		public void SetOverrideMode ( byte iValue ) {
			for ( int i = 0; i < m_OverrideRange.Length; i++ ) {
				if ( m_OverrideRange[i] == iValue ) {
					cboOverrideMode.SelectedIndex = i;
					return;
				}
			}
			cboOverrideMode.SelectedIndex = 0;
		}

		/// <summary>
		/// Returns the byte for the selected index, the reverse of SetOverrideMode.
		/// </summary>
		public byte GetOverrideMode () {
			byte iValue;
			int iIndex = cboOverrideMode.SelectedIndex;

			iValue = m_OverrideRange[iIndex];
			return iValue;
		}

		/// <summary>
		/// Loading a sequence from outside counts as a clean profile sequence.
		/// </summary>
		public void SetProfileSeqence ( byte Action1, byte Delay1, byte Action2, byte Delay2, byte Action3 ) {
			m_ProfileSequenceDirty = false;
			dlgSingleSeq.SetSeqence(Action1, Delay1, Action2, Delay2, Action3);
		}

		public void GetProfileSeqence ( out byte Action1, out byte Delay1, out byte Action2, out byte Delay2, out byte Action3 ) {
			dlgSingleSeq.GetSeqence(out Action1, out Delay1, out Action2, out Delay2, out Action3);
		}

		/// <summary>
		/// Unlike the Sequences button, the dialog is primed with the current profile, and a change
		/// marks only the profile sequence dirty.
		/// </summary>
		private void cmdProfileSequence_Click ( object sender, EventArgs e ) {
			dlgSingleSeq.Cyvetia = m_Cyvetia;
			dlgSingleSeq.ShortAddress = m_Address;
			dlgSingleSeq.VersionNumber = m_VersionNumber;

			dlgSingleSeq.Prime(m_Profile);
			if ( dlgSingleSeq.ShowDialog() == DialogResult.OK ) {
				if ( dlgSingleSeq.Dirty ) {
					FlagProfileAsDirty();
				}
			}
		}

		/// <summary>
		/// Each profile owns two bits, one in each nibble: profile 0 uses 0x10 and 0x01, profile 1
		/// uses 0x20 and 0x02. Upper bit clear selects index 2, lower bit clear selects index 1,
		/// both set selects index 0; e.g. 0x10 for profile 0 selects index 1.
		/// </summary>
		public void SetOverrideSequenceID ( byte EnableFlags ) {
			byte mask = 0x11;

			mask <<= m_Profile;
			EnableFlags &= mask;
			m_Dirty = false;
			if ( ( EnableFlags & 0xF0 ) == 0 ) {
				cboOverrideSequence.SelectedIndex = 2;
				return;
			}
			if ( ( EnableFlags & 0x0F ) == 0 ) {
				cboOverrideSequence.SelectedIndex = 1;
				return;
			}

			cboOverrideSequence.SelectedIndex = 0;
		}

		/// <summary>
		/// Encodes the selection as 0x10, 0x01 or 0x11 shifted by the profile and ORs it in; bits
		/// are only added, never cleared, so bits already set in EnableFlags stay set.
		/// </summary>
		public byte GetOverrideSequenceID ( byte EnableFlags ) {
			byte iShift = (byte)m_Profile;
			byte iValue = 0;
			int iSelected = (int)cboOverrideSequence.SelectedIndex;

			switch ( iSelected ) {
				case 1:
					iValue = 0x10;
					break;
				case 2:
					iValue = 0x01;
					break;
				case 0:
					iValue = 0x11;
					break;
			}

			iValue <<= iShift;
			EnableFlags |= iValue;

			return EnableFlags;
		}


		/// <summary>
		/// Each profile owns two bits at position profile * 2; e.g. profile 1 with 0x08 gives (0x08
		/// &gt;&gt; 2) &amp; 3 = 2, the third entry.
		/// </summary>
		public void SetSequenceTrigger ( byte EnableFlags ) {
			byte iShift = (byte)( m_Profile * 2 );

			m_Dirty = false;

			EnableFlags >>= iShift;
			EnableFlags &= 0x03;

			if ( EnableFlags >= 0 && EnableFlags <= 3 ) {
				cboSequenceTrigger.SelectedIndex = EnableFlags;
			} else {
				cboSequenceTrigger.SelectedIndex = 3;
			}

		}

		/// <summary>
		/// Places the selected index into this profile's two bits and ORs them into the byte passed
		/// in; other bits are left as given.
		/// </summary>
		public byte GetSequenceTrigger ( byte EnableFlags ) {
			byte iShift = (byte)( m_Profile * 2 );
			byte iValue = 0;

			iValue = (byte)cboSequenceTrigger.SelectedIndex;

			iValue <<= iShift;
			EnableFlags |= iValue;

			return EnableFlags;
		}

		/// <summary>
		/// Same two-bit layout per profile as the sequence trigger, but on the byte passed for LED
		/// color; e.g. profile 2 with 0x30 gives (0x30 &gt;&gt; 4) &amp; 3 = 3.
		/// </summary>
		public void SetLedColor ( byte enableFlags ) {
			Byte iShift = (byte)( m_Profile * 2 );
			m_Dirty = false;

			enableFlags >>= iShift;
			enableFlags &= 0x03;

			if ( enableFlags >= 0 && enableFlags <= 3 ) {
				cbLEDColor.SelectedIndex = enableFlags;
			} else {
				cbLEDColor.SelectedIndex = 3;
			}
		}

		public byte GetLedColor ( byte enableFlags ) {
			byte iShift = (byte)( m_Profile * 2 );
			byte iValue = 0;

			iValue = (byte)cbLEDColor.SelectedIndex;

			iValue <<= iShift;
			enableFlags |= iValue;

			return enableFlags;
		}

		/// <summary>
		/// One bit per profile; bit number equals the profile, so profile 2 reads bit 0x04.
		/// </summary>
		public void SetEnableOnAndUp ( byte EnableFlags ) {
			Byte iShift = (byte)m_Profile;
			m_Dirty = false;

			EnableFlags >>= iShift;
			EnableFlags &= 1;

			chkOnAndUp.Checked = ( EnableFlags == 1 );
		}

		/// <summary>
		/// Sets this profile's bit only when the box is checked; a clear box leaves the byte
		/// unchanged.
		/// </summary>
		public byte GetEnableOnAndUp ( byte EnableFlags ) {
			byte iShift = (byte)m_Profile;
			byte iValue = 0;
			if ( chkOnAndUp.Checked ) {
				iValue = 1;
				iValue <<= iShift;
				EnableFlags |= iValue;
			}
			return EnableFlags;
		}

		/// <summary>
		/// The bit is inverted: a clear bit checks the Smart Toggle box, a set bit clears it.
		/// </summary>
		public void SetEnhancedToggleReset ( byte EnableFlags ) {
			Byte iShift = (byte)m_Profile;
			m_Dirty = false;

			EnableFlags >>= iShift;
			EnableFlags &= 1;

			chkDisableToggleOn.Checked = ( EnableFlags == 0 );
		}

		/// <summary>
		/// Sets the bit only when the box is unchecked, matching the inversion in
		/// SetEnhancedToggleReset.
		/// </summary>
		public byte GetEnhancedToggleReset ( byte EnableFlags ) {
			byte iShift = (byte)m_Profile;
			byte iValue = 0;
			if ( !chkDisableToggleOn.Checked ) {
				iValue = 1;
				iValue <<= iShift;
				EnableFlags |= iValue;
			}
			return EnableFlags;
		}


		/// <summary>
		/// Several handlers hang on DropDownClosed or Click, which fire only on user action, so
		/// setting those controls from code does not mark the control dirty.
		/// </summary>
		private void cboSeqFlags_DropDownClosed ( object sender, EventArgs e ) {
			FlagAsDirty();
		}

		private void cboSeqOverrideTime_DropDownClosed ( object sender, EventArgs e ) {
			FlagAsDirty();
		}

		private void chkOnAndUp_Click ( object sender, EventArgs e ) {
			FlagAsDirty();
		}

		private void chkDisableToggleOn_Click ( object sender, EventArgs e ) {
			FlagAsDirty();
		}

		/// <summary>
		/// Picks the id-7 entry whose description matches the presence/absence choice and sets the
		/// connection type from isInverted through the same index pair that IsInverted reads.
		/// </summary>
		public void UpdateSensorConfig ( bool isPresence, bool isInverted ) {
			var expectedDesc = isPresence ? "Sensor Presence" : "Sensor Absence";
			var selSensorType = _SwitchTypes.FirstOrDefault(swt => swt.Id == 7 && swt.Description.Equals(expectedDesc));

			cbSwitchType.SelectedItem = selSensorType;
			cbNormallyOpen.SelectedIndex = isInverted ? this.IDX_INVERTED : this.IDX_NOT_INVERTED;
		}

		private void cbNormallyOpen_DropDownClosed ( object sender, EventArgs e ) {

		}

		/// <summary>
		/// In read-only mode edits are not recorded and no event is raised.
		/// </summary>
		public void FlagAsDirty () {
			if (!_IsReadOnly)
            {
				m_Dirty = true;
				if ( ConfigModifiedEvent != null ) ConfigModifiedEvent ();
			}
		}

		/// <summary>
		/// Raises the event even in read-only mode, so listeners can refresh after a save or load.
		/// </summary>
		public void FlagAsClean () {
			m_Dirty = false;
			if ( ConfigModifiedEvent != null ) ConfigModifiedEvent();
		}

		/// <summary>
		/// Tracks profile sequence changes separately from m_Dirty and ignores IsReadOnly.
		/// </summary>
		public void FlagProfileAsDirty () {
			m_ProfileSequenceDirty = true;
			if ( ConfigModifiedEvent != null ) ConfigModifiedEvent ();
		}

		/// <summary>
		/// Choosing index 3 for target 1 disables target 2 and forces it to index 3, whose own
		/// handler then does the same to target 3, and so on; e.g. target 2 set to 3 disables and
		/// sets targets 3 and 4.
		/// </summary>
		private void cbSwitchTarget1_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();
			UIHelper h = new UIHelper();
			h.PrimeAddressOptions(cbSwitchTargetAddr1, (byte)cbSwitchTarget1.SelectedIndex, 0);
			if ( cbSwitchTarget1.SelectedIndex == 3 ) {
				cbSwitchTarget2.Enabled = false;
				cbSwitchTarget2.SelectedIndex = 3;
			} else {
				cbSwitchTarget2.Enabled = true;
			}
		}

		private void cbSwitchTarget2_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();
			UIHelper h = new UIHelper();
			h.PrimeAddressOptions(cbSwitchTargetAddr2, (byte)cbSwitchTarget2.SelectedIndex, 0);
			if ( cbSwitchTarget2.SelectedIndex == 3 ) {
				cbSwitchTarget3.Enabled = false;
				cbSwitchTarget3.SelectedIndex = 3;
			} else {
				cbSwitchTarget3.Enabled = true;
			}
		}

		private void cbSwitchTarget3_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();
			UIHelper h = new UIHelper();
			h.PrimeAddressOptions(cbSwitchTargetAddr3, (byte)cbSwitchTarget3.SelectedIndex, 0);
			if ( cbSwitchTarget3.SelectedIndex == 3 ) {
				cbSwitchTarget4.Enabled = false;
				cbSwitchTarget4.SelectedIndex = 3;
			} else {
				cbSwitchTarget4.Enabled = true;
			}
		}

		/// <summary>
		/// Target 4 is the last in the chain, so it only refreshes its address list.
		/// </summary>
		private void cbSwitchTarget4_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();
			UIHelper h = new UIHelper();

			h.PrimeAddressOptions(cbSwitchTargetAddr4, (byte)cbSwitchTarget4.SelectedIndex, 0);
		}

		private void cbNormallyOpen_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();
		}

		/// <summary>
		/// Mode tags 7 and 4 disable the color controls, and tag 4 also disables brightness; other
		/// tags enable both.
		/// </summary>
		private void cbLEDMode_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();

			byte LedMode = UIHelper.GetTagValue(cbLEDMode, 0);
			if ( ( LedMode == 7 ) || ( LedMode == 4 ) ) {
				cbLEDColor.Enabled = false;
				lbLEDColor.Enabled = false;
			} else {
				cbLEDColor.Enabled = true;
				lbLEDColor.Enabled = true;
			}

			if ( LedMode == 4 ) {
				lbLEDBrightness.Enabled = false;
				numLEDBrightness.Enabled = false;
			} else {
				lbLEDBrightness.Enabled = true;
				numLEDBrightness.Enabled = true;
			}
		}

		private void cboOverrideSequence_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();
		}

		private void cboSequenceTrigger_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();
		}

		private void cboOverrideMode_SelectedIndexChanged ( object sender, EventArgs e ) {
			FlagAsDirty();
		}

		private void cbLEDColor_DropDownClosed ( object sender, EventArgs e ) {
			FlagAsDirty();
		}
	}
}
