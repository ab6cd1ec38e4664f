/*
 * Runs a Windows Forms tool that finds controllers with two DALI loops on the local network over
 * UDP, lists them, and edits or commands the selected one. A search sends a text datagram to port
 * 1235 and starts a background thread that listens on that same port. Each reply is cut at fixed
 * character offsets into a ListViewItem, which is then handed to the UI thread. Clicking a row
 * copies its columns into the edit panel. The update, loop, mode and trace commands rebuild text
 * messages from those boxes and send them to the row's IP address or by broadcast, and user
 * settings keep the broadcast choice and the last address range.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using BMDALI_Manager.Properties;

namespace BMDALI_Manager
{
	public class frmMain : System.Windows.Forms.Form
	{
		/// <summary>
		/// Indexes into ListViewItem.SubItems. They follow the column order set in
		/// InitializeComponent and the order in which ParseWhoAreYou adds subitems, so all three
		/// must change together.
		/// </summary>
		private const int VIEW_MODEL			= 0;
		private const int VIEW_VERSION			= 1;
		private const int VIEW_MODE				= 2;
		private const int VIEW_MAC				= 3;
		private const int VIEW_IP				= 4;
		private const int VIEW_MASK				= 5;
		private const int VIEW_PORT				= 6;
		private const int VIEW_SITECODE			= 7;
		private const int VIEW_PANEL			= 8;
		private const int VIEW_DESCRIPTION		= 9;
		private const int VIEW_LOCATION			= 10;
		private const int VIEW_LEVEL			= 11;
		private const int VIEW_LOOPA			= 12;
		private const int VIEW_LOOPB			= 13;
		private const int VIEW_TRACE			= 14;
		private const int VIEW_STATUS			= 15;
		private const int VIEW_GATEWAY			= 16;
		private const int VIEW_UDP				= 17;
		private const int VIEW_DELAY			= 18;
		private const int VIEW_DATA_TARGET		= 19;
		private const int VIEW_NVDELAY			= 20;
		/// <summary>
		/// Limited broadcast address, used by the one-argument Send for searches and broadcast
		/// updates.
		/// </summary>
		private static IPAddress	GroupAddress	= IPAddress.Parse("255.255.255.255");
		/// <summary>
		/// Destination port for both Send overloads. listenerIP binds the same port, so replies
		/// sent back to it reach the listen thread.
		/// </summary>
		private static int			GroupPort		= 1235;
		IPEndPoint					listenerIP	= new IPEndPoint(IPAddress.Any, 1235);
		/// <summary>
		/// Replaced by StartListener on each search. It runs until its socket fails or times out,
		/// and Dispose aborts it.
		/// </summary>
		public Thread				m_PollThread = null;
		public UdpClient			listener	= null;
		private System.Windows.Forms.ListView lvModules;
		private System.Windows.Forms.ImageList imlLights;
		private System.Windows.Forms.Panel pnlController;
		private System.Windows.Forms.TextBox txtMask4;
		private System.Windows.Forms.TextBox txtMask3;
		private System.Windows.Forms.TextBox txtMask2;
		private System.Windows.Forms.TextBox txtIP4;
		private System.Windows.Forms.TextBox txtIP3;
		private System.Windows.Forms.TextBox txtLocation;
		private System.Windows.Forms.TextBox txtIP2;
		private System.Windows.Forms.TextBox txtPort;
		private System.Windows.Forms.TextBox txtLoopB;
		private System.Windows.Forms.TextBox txtLoopA;
		private System.Windows.Forms.TextBox txtSiteCode;
		private System.Windows.Forms.TextBox txtType;
		private System.Windows.Forms.TextBox txtDescription;
		private System.Windows.Forms.TextBox txtMask1;
		private System.Windows.Forms.TextBox txtIP1;
		private System.Windows.Forms.TextBox txtMAC;
		private System.Windows.Forms.TextBox txtPanelID;
		private System.Windows.Forms.Label lblLocation;
		private System.Windows.Forms.Label lblPort;
		private System.Windows.Forms.Label lblLoopB;
		private System.Windows.Forms.Label lblLoopA;
		private System.Windows.Forms.Label lblSiteCode;
		private System.Windows.Forms.Button cmdOff;
		private System.Windows.Forms.Label lblType;
		private System.Windows.Forms.Label lblDescription;
		private System.Windows.Forms.Label lblMask;
		private System.Windows.Forms.Label lblIP;
		private System.Windows.Forms.Label lblMAC;
		private System.Windows.Forms.Label lblID;
		private System.Windows.Forms.Button cmdLoopA;
		private System.Windows.Forms.Button cmdUpdate;
		private System.Windows.Forms.Button cmdLoopB;
		private System.Windows.Forms.ToolBar toolBar;
		private System.Windows.Forms.ToolBarButton tbbSearch;
		private System.Windows.Forms.ToolBarButton tbbMonitor;
		private System.Windows.Forms.ContextMenu mnuSearch;
		private System.Windows.Forms.MenuItem mnuSearchAll;
		private System.Windows.Forms.MenuItem mnuSearchAlarms;
		private System.Windows.Forms.MenuItem mnuSearchOK;
		private System.Windows.Forms.ToolBarButton tbbMaintenance;
		private System.Windows.Forms.ContextMenu mnuController;
		private System.Windows.Forms.MenuItem mnuLoopA;
		private System.Windows.Forms.MenuItem mnuLoopB;
		private System.Windows.Forms.MenuItem mnuOff;
		private System.Windows.Forms.MenuItem mnuBreak;
		private System.Windows.Forms.MenuItem mnuStatus;
		private System.Windows.Forms.ColumnHeader colType;
		private System.Windows.Forms.ColumnHeader colMac;
		private System.Windows.Forms.ColumnHeader colIP;
		private System.Windows.Forms.ColumnHeader colMask;
		private System.Windows.Forms.ColumnHeader colPort;
		private System.Windows.Forms.ColumnHeader colSiteCode;
		private System.Windows.Forms.ColumnHeader colPanel;
		private System.Windows.Forms.ColumnHeader colDescription;
		private System.Windows.Forms.ColumnHeader colLocation;
		private System.Windows.Forms.ColumnHeader colLoopA;
		private System.Windows.Forms.ColumnHeader colLoopB;
		private System.Windows.Forms.ImageList imlIcons;
		private System.Windows.Forms.ColumnHeader colStatus;
		private System.Windows.Forms.RadioButton optStop;
		private System.Windows.Forms.RadioButton optRun;
		private System.Windows.Forms.Label lblMode;
		private System.Windows.Forms.ContextMenu mnuTrace;
		private System.Windows.Forms.MenuItem mnuAllTraceON;
		private System.Windows.Forms.MenuItem mnuAllTraceOff;
		private System.Windows.Forms.MenuItem mnuTraceOn;
		private System.Windows.Forms.MenuItem mnuTraceOff;
		private System.Windows.Forms.ColumnHeader colVersion;
		private System.Windows.Forms.ColumnHeader colMode;
		private System.Windows.Forms.ColumnHeader colTrace;
		private System.Windows.Forms.ComboBox cboTrace;
		private System.Windows.Forms.Label lblTrace;
		private System.Windows.Forms.MenuItem mnuBreak2;
		private System.Windows.Forms.MenuItem mnuMode;
		private System.Windows.Forms.MenuItem mnuModeRun;
		private System.Windows.Forms.MenuItem mnuModeStop;
		private System.Windows.Forms.MenuItem mnuUDPTrace;
		private System.Windows.Forms.MenuItem mnuUDPTraceOn;
		private System.Windows.Forms.MenuItem mnuUDPTraceOff;
		private System.Windows.Forms.Button cmdStatus;
		private System.Windows.Forms.ToolBarButton tbbUpgrade;
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MenuItem mnuSettings;
		private System.Windows.Forms.Label lblLevel;
		private System.Windows.Forms.ColumnHeader colLevel;
		private System.Windows.Forms.NumericUpDown nudLevel;
		private System.Windows.Forms.MenuItem mnuSearchLevel;
		private System.Windows.Forms.Button cmdPrime;
		private System.Windows.Forms.Button cmdVersion;
		private System.Windows.Forms.ToolBarButton tbbStatus;
		private System.Windows.Forms.HelpProvider helpProvider1;
		private System.Windows.Forms.ToolBarButton tbHelp;
		private TransBox.TransBox transBox1;
		private System.Windows.Forms.TextBox txtGateway4;
		private System.Windows.Forms.TextBox txtGateway3;
		private System.Windows.Forms.TextBox txtGateway2;
		private System.Windows.Forms.TextBox txtGateway1;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.ComboBox cboUDP;
		private System.Windows.Forms.ColumnHeader colGateway;
		private System.Windows.Forms.ColumnHeader colUDP;
		private System.Windows.Forms.ContextMenu mnuEdit;
		private System.Windows.Forms.MenuItem mnuEditBMUpdate;
		private System.Windows.Forms.NumericUpDown numDelay;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.ColumnHeader colDelay;
		private System.Windows.Forms.CheckBox chkProfileStart;
		private System.Windows.Forms.TextBox txtDataAddress4;
		private System.Windows.Forms.TextBox txtDataAddress3;
		private System.Windows.Forms.TextBox txtDataAddress2;
		private System.Windows.Forms.TextBox txtDataAddress1;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.ColumnHeader colDataTarget;
		private int m_ChallangeDiff = 0;
		/// <summary>
		/// Dotted address of the row last loaded by PrimeDetails. UpdateDetails sends to it when
		/// broadcast update is unchecked.
		/// </summary>
		string _SelectedIP = string.Empty;
		private System.Windows.Forms.MenuItem mnuSearchAddress;
		private System.Windows.Forms.CheckBox chkNVRefresh;
		private System.Windows.Forms.NumericUpDown numNVDelay;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.ColumnHeader colNVDelay;
		private System.Windows.Forms.CheckBox chkBroadcastUpdate;
		private System.ComponentModel.IContainer components;

		public frmMain()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			// Load app settings
			Settings applicationSettings = new Settings();
			// Restores the broadcast choice saved by chkBroadcastUpdate_Click.
			chkBroadcastUpdate.Checked = applicationSettings.BroadcastSearch;

			try
			{
				cmdUpdate.Enabled = true;
				cmdLoopA.Enabled = true;
				cmdLoopB.Enabled = true;
				cmdOff.Enabled = true;
				cmdUpdate.Enabled = true;
			}
			catch (Exception ex)
			{
				System.Console.WriteLine(ex.Message);
			}

			lvModules.FullRowSelect = true;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			try
			{
				if( disposing )
				{
					if (components != null) 
					{
						components.Dispose();
					}
				}
				base.Dispose( disposing );

				// If no search ever ran, m_PollThread and listener are still null, and the
				// resulting exception ends in the empty catch.
				m_PollThread.Abort();
				listener.Close();
			}
			catch (Exception)
			{
			}
		}


		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
			this.imlLights = new System.Windows.Forms.ImageList(this.components);
			this.lvModules = new System.Windows.Forms.ListView();
			this.colType = new System.Windows.Forms.ColumnHeader();
			this.colVersion = new System.Windows.Forms.ColumnHeader();
			this.colMode = new System.Windows.Forms.ColumnHeader();
			this.colMac = new System.Windows.Forms.ColumnHeader();
			this.colIP = new System.Windows.Forms.ColumnHeader();
			this.colMask = new System.Windows.Forms.ColumnHeader();
			this.colPort = new System.Windows.Forms.ColumnHeader();
			this.colSiteCode = new System.Windows.Forms.ColumnHeader();
			this.colPanel = new System.Windows.Forms.ColumnHeader();
			this.colDescription = new System.Windows.Forms.ColumnHeader();
			this.colLocation = new System.Windows.Forms.ColumnHeader();
			this.colLevel = new System.Windows.Forms.ColumnHeader();
			this.colLoopA = new System.Windows.Forms.ColumnHeader();
			this.colLoopB = new System.Windows.Forms.ColumnHeader();
			this.colTrace = new System.Windows.Forms.ColumnHeader();
			this.colStatus = new System.Windows.Forms.ColumnHeader();
			this.colGateway = new System.Windows.Forms.ColumnHeader();
			this.colUDP = new System.Windows.Forms.ColumnHeader();
			this.colDelay = new System.Windows.Forms.ColumnHeader();
			this.colDataTarget = new System.Windows.Forms.ColumnHeader();
			this.colNVDelay = new System.Windows.Forms.ColumnHeader();
			this.mnuController = new System.Windows.Forms.ContextMenu();
			this.mnuStatus = new System.Windows.Forms.MenuItem();
			this.mnuBreak = new System.Windows.Forms.MenuItem();
			this.mnuLoopA = new System.Windows.Forms.MenuItem();
			this.mnuLoopB = new System.Windows.Forms.MenuItem();
			this.mnuOff = new System.Windows.Forms.MenuItem();
			this.mnuBreak2 = new System.Windows.Forms.MenuItem();
			this.mnuMode = new System.Windows.Forms.MenuItem();
			this.mnuModeRun = new System.Windows.Forms.MenuItem();
			this.mnuModeStop = new System.Windows.Forms.MenuItem();
			this.mnuUDPTrace = new System.Windows.Forms.MenuItem();
			this.mnuUDPTraceOn = new System.Windows.Forms.MenuItem();
			this.mnuUDPTraceOff = new System.Windows.Forms.MenuItem();
			this.menuItem1 = new System.Windows.Forms.MenuItem();
			this.mnuSettings = new System.Windows.Forms.MenuItem();
			this.pnlController = new System.Windows.Forms.Panel();
			this.chkNVRefresh = new System.Windows.Forms.CheckBox();
			this.numNVDelay = new System.Windows.Forms.NumericUpDown();
			this.label5 = new System.Windows.Forms.Label();
			this.txtDataAddress4 = new System.Windows.Forms.TextBox();
			this.txtDataAddress3 = new System.Windows.Forms.TextBox();
			this.txtDataAddress2 = new System.Windows.Forms.TextBox();
			this.txtDataAddress1 = new System.Windows.Forms.TextBox();
			this.label4 = new System.Windows.Forms.Label();
			this.chkProfileStart = new System.Windows.Forms.CheckBox();
			this.numDelay = new System.Windows.Forms.NumericUpDown();
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.cboUDP = new System.Windows.Forms.ComboBox();
			this.txtGateway4 = new System.Windows.Forms.TextBox();
			this.txtGateway3 = new System.Windows.Forms.TextBox();
			this.txtGateway2 = new System.Windows.Forms.TextBox();
			this.txtGateway1 = new System.Windows.Forms.TextBox();
			this.label1 = new System.Windows.Forms.Label();
			this.cmdVersion = new System.Windows.Forms.Button();
			this.cmdPrime = new System.Windows.Forms.Button();
			this.nudLevel = new System.Windows.Forms.NumericUpDown();
			this.lblLevel = new System.Windows.Forms.Label();
			this.lblTrace = new System.Windows.Forms.Label();
			this.cboTrace = new System.Windows.Forms.ComboBox();
			this.lblMode = new System.Windows.Forms.Label();
			this.optRun = new System.Windows.Forms.RadioButton();
			this.optStop = new System.Windows.Forms.RadioButton();
			this.cmdLoopB = new System.Windows.Forms.Button();
			this.cmdStatus = new System.Windows.Forms.Button();
			this.txtMask4 = new System.Windows.Forms.TextBox();
			this.txtMask3 = new System.Windows.Forms.TextBox();
			this.txtMask2 = new System.Windows.Forms.TextBox();
			this.txtIP4 = new System.Windows.Forms.TextBox();
			this.txtIP3 = new System.Windows.Forms.TextBox();
			this.txtLocation = new System.Windows.Forms.TextBox();
			this.txtIP2 = new System.Windows.Forms.TextBox();
			this.txtPort = new System.Windows.Forms.TextBox();
			this.txtLoopB = new System.Windows.Forms.TextBox();
			this.txtLoopA = new System.Windows.Forms.TextBox();
			this.txtSiteCode = new System.Windows.Forms.TextBox();
			this.txtType = new System.Windows.Forms.TextBox();
			this.txtDescription = new System.Windows.Forms.TextBox();
			this.txtMask1 = new System.Windows.Forms.TextBox();
			this.txtIP1 = new System.Windows.Forms.TextBox();
			this.txtMAC = new System.Windows.Forms.TextBox();
			this.txtPanelID = new System.Windows.Forms.TextBox();
			this.lblLocation = new System.Windows.Forms.Label();
			this.lblPort = new System.Windows.Forms.Label();
			this.lblLoopB = new System.Windows.Forms.Label();
			this.lblLoopA = new System.Windows.Forms.Label();
			this.lblSiteCode = new System.Windows.Forms.Label();
			this.cmdOff = new System.Windows.Forms.Button();
			this.cmdLoopA = new System.Windows.Forms.Button();
			this.cmdUpdate = new System.Windows.Forms.Button();
			this.lblType = new System.Windows.Forms.Label();
			this.lblDescription = new System.Windows.Forms.Label();
			this.lblMask = new System.Windows.Forms.Label();
			this.lblIP = new System.Windows.Forms.Label();
			this.lblMAC = new System.Windows.Forms.Label();
			this.lblID = new System.Windows.Forms.Label();
			this.toolBar = new System.Windows.Forms.ToolBar();
			this.tbbSearch = new System.Windows.Forms.ToolBarButton();
			this.mnuSearch = new System.Windows.Forms.ContextMenu();
			this.mnuSearchAll = new System.Windows.Forms.MenuItem();
			this.mnuSearchAlarms = new System.Windows.Forms.MenuItem();
			this.mnuSearchOK = new System.Windows.Forms.MenuItem();
			this.mnuSearchLevel = new System.Windows.Forms.MenuItem();
			this.mnuSearchAddress = new System.Windows.Forms.MenuItem();
			this.tbbStatus = new System.Windows.Forms.ToolBarButton();
			this.tbbMonitor = new System.Windows.Forms.ToolBarButton();
			this.mnuTrace = new System.Windows.Forms.ContextMenu();
			this.mnuAllTraceON = new System.Windows.Forms.MenuItem();
			this.mnuAllTraceOff = new System.Windows.Forms.MenuItem();
			this.mnuTraceOn = new System.Windows.Forms.MenuItem();
			this.mnuTraceOff = new System.Windows.Forms.MenuItem();
			this.tbbUpgrade = new System.Windows.Forms.ToolBarButton();
			this.mnuEdit = new System.Windows.Forms.ContextMenu();
			this.mnuEditBMUpdate = new System.Windows.Forms.MenuItem();
			this.tbbMaintenance = new System.Windows.Forms.ToolBarButton();
			this.tbHelp = new System.Windows.Forms.ToolBarButton();
			this.imlIcons = new System.Windows.Forms.ImageList(this.components);
			this.helpProvider1 = new System.Windows.Forms.HelpProvider();
			this.transBox1 = new TransBox.TransBox();
			this.chkBroadcastUpdate = new System.Windows.Forms.CheckBox();
			this.pnlController.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.numNVDelay)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numDelay)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.nudLevel)).BeginInit();
			this.SuspendLayout();
			// 
			// imlLights
			// 
			this.imlLights.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imlLights.ImageStream")));
			this.imlLights.TransparentColor = System.Drawing.Color.White;
			this.imlLights.Images.SetKeyName(0, "");
			this.imlLights.Images.SetKeyName(1, "");
			this.imlLights.Images.SetKeyName(2, "");
			this.imlLights.Images.SetKeyName(3, "");
			this.imlLights.Images.SetKeyName(4, "");
			this.imlLights.Images.SetKeyName(5, "HelpFile.bmp");
			// 
			// lvModules
			// 
			this.lvModules.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.lvModules.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colType,
            this.colVersion,
            this.colMode,
            this.colMac,
            this.colIP,
            this.colMask,
            this.colPort,
            this.colSiteCode,
            this.colPanel,
            this.colDescription,
            this.colLocation,
            this.colLevel,
            this.colLoopA,
            this.colLoopB,
            this.colTrace,
            this.colStatus,
            this.colGateway,
            this.colUDP,
            this.colDelay,
            this.colDataTarget,
            this.colNVDelay});
			this.lvModules.ContextMenu = this.mnuController;
			this.lvModules.FullRowSelect = true;
			this.lvModules.Location = new System.Drawing.Point(0, 48);
			this.lvModules.MultiSelect = false;
			this.lvModules.Name = "lvModules";
			this.lvModules.Size = new System.Drawing.Size(871, 171);
			this.lvModules.TabIndex = 37;
			this.lvModules.UseCompatibleStateImageBehavior = false;
			this.lvModules.View = System.Windows.Forms.View.Details;
			this.lvModules.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.lvModules_ColumnClick);
			this.lvModules.SelectedIndexChanged += new System.EventHandler(this.lvModules_SelectedIndexChanged);
			this.lvModules.Click += new System.EventHandler(this.lvModules_Click);
			this.lvModules.DoubleClick += new System.EventHandler(this.lvModules_DoubleClick);
			// 
			// colType
			// 
			this.colType.Text = "Model";
			this.colType.Width = 80;
			// 
			// colVersion
			// 
			this.colVersion.Text = "Version";
			// 
			// colMode
			// 
			this.colMode.Text = "Mode";
			this.colMode.Width = 40;
			// 
			// colMac
			// 
			this.colMac.Text = "MAC Address";
			this.colMac.Width = 90;
			// 
			// colIP
			// 
			this.colIP.Text = "IP Address";
			this.colIP.Width = 94;
			// 
			// colMask
			// 
			this.colMask.Text = "Subnet Mask";
			this.colMask.Width = 94;
			// 
			// colPort
			// 
			this.colPort.Text = "Port";
			this.colPort.Width = 40;
			// 
			// colSiteCode
			// 
			this.colSiteCode.Text = "Site Code";
			// 
			// colPanel
			// 
			this.colPanel.Text = "ID";
			this.colPanel.Width = 40;
			// 
			// colDescription
			// 
			this.colDescription.Text = "Description";
			this.colDescription.Width = 80;
			// 
			// colLocation
			// 
			this.colLocation.Text = "Location";
			// 
			// colLevel
			// 
			this.colLevel.Text = "Level";
			this.colLevel.Width = 40;
			// 
			// colLoopA
			// 
			this.colLoopA.Text = "DALI A";
			// 
			// colLoopB
			// 
			this.colLoopB.Text = "DALI B";
			// 
			// colTrace
			// 
			this.colTrace.Text = "Trace";
			this.colTrace.Width = 40;
			// 
			// colStatus
			// 
			this.colStatus.Text = "Status";
			// 
			// colGateway
			// 
			this.colGateway.Text = "Gateway";
			// 
			// colUDP
			// 
			this.colUDP.Text = "UDP";
			// 
			// colDelay
			// 
			this.colDelay.Text = "Delay";
			// 
			// colDataTarget
			// 
			this.colDataTarget.Text = "Data Target";
			// 
			// colNVDelay
			// 
			this.colNVDelay.Text = "NV Delay";
			// 
			// mnuController
			// 
			this.mnuController.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuStatus,
            this.mnuBreak,
            this.mnuLoopA,
            this.mnuLoopB,
            this.mnuOff,
            this.mnuBreak2,
            this.mnuMode,
            this.mnuUDPTrace,
            this.menuItem1,
            this.mnuSettings});
			this.mnuController.Popup += new System.EventHandler(this.mnuController_Popup);
			// 
			// mnuStatus
			// 
			this.mnuStatus.Index = 0;
			this.mnuStatus.Text = "View Status";
			this.mnuStatus.Click += new System.EventHandler(this.mnuStatus_Click);
			// 
			// mnuBreak
			// 
			this.mnuBreak.Index = 1;
			this.mnuBreak.Text = "-";
			// 
			// mnuLoopA
			// 
			this.mnuLoopA.Index = 2;
			this.mnuLoopA.Text = "DALI A ON";
			this.mnuLoopA.Click += new System.EventHandler(this.mnuLoopA_Click);
			// 
			// mnuLoopB
			// 
			this.mnuLoopB.Index = 3;
			this.mnuLoopB.Text = "DALI B ON";
			this.mnuLoopB.Click += new System.EventHandler(this.mnuLoopB_Click);
			// 
			// mnuOff
			// 
			this.mnuOff.Index = 4;
			this.mnuOff.Text = "All OFF";
			this.mnuOff.Click += new System.EventHandler(this.mnuOff_Click);
			// 
			// mnuBreak2
			// 
			this.mnuBreak2.Index = 5;
			this.mnuBreak2.Text = "-";
			// 
			// mnuMode
			// 
			this.mnuMode.Index = 6;
			this.mnuMode.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuModeRun,
            this.mnuModeStop});
			this.mnuMode.Text = "Mode";
			// 
			// mnuModeRun
			// 
			this.mnuModeRun.Index = 0;
			this.mnuModeRun.Text = "Run";
			this.mnuModeRun.Click += new System.EventHandler(this.mnuModeRun_Click);
			// 
			// mnuModeStop
			// 
			this.mnuModeStop.Index = 1;
			this.mnuModeStop.Text = "Stop";
			this.mnuModeStop.Click += new System.EventHandler(this.mnuModeStop_Click);
			// 
			// mnuUDPTrace
			// 
			this.mnuUDPTrace.Index = 7;
			this.mnuUDPTrace.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuUDPTraceOn,
            this.mnuUDPTraceOff});
			this.mnuUDPTrace.Text = "Trace";
			// 
			// mnuUDPTraceOn
			// 
			this.mnuUDPTraceOn.Index = 0;
			this.mnuUDPTraceOn.Text = "Trace ON";
			this.mnuUDPTraceOn.Click += new System.EventHandler(this.mnuUDPTraceOn_Click);
			// 
			// mnuUDPTraceOff
			// 
			this.mnuUDPTraceOff.Index = 1;
			this.mnuUDPTraceOff.Text = "Trace OFF";
			this.mnuUDPTraceOff.Click += new System.EventHandler(this.mnuUDPTraceOff_Click);
			// 
			// menuItem1
			// 
			this.menuItem1.Index = 8;
			this.menuItem1.Text = "-";
			// 
			// mnuSettings
			// 
			this.mnuSettings.Index = 9;
			this.mnuSettings.Text = "Edit Settings";
			this.mnuSettings.Click += new System.EventHandler(this.mnuSettings_Click);
			// 
			// pnlController
			// 
			this.pnlController.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.pnlController.Controls.Add(this.chkBroadcastUpdate);
			this.pnlController.Controls.Add(this.chkNVRefresh);
			this.pnlController.Controls.Add(this.numNVDelay);
			this.pnlController.Controls.Add(this.label5);
			this.pnlController.Controls.Add(this.txtDataAddress4);
			this.pnlController.Controls.Add(this.txtDataAddress3);
			this.pnlController.Controls.Add(this.txtDataAddress2);
			this.pnlController.Controls.Add(this.txtDataAddress1);
			this.pnlController.Controls.Add(this.label4);
			this.pnlController.Controls.Add(this.chkProfileStart);
			this.pnlController.Controls.Add(this.numDelay);
			this.pnlController.Controls.Add(this.label3);
			this.pnlController.Controls.Add(this.label2);
			this.pnlController.Controls.Add(this.cboUDP);
			this.pnlController.Controls.Add(this.txtGateway4);
			this.pnlController.Controls.Add(this.txtGateway3);
			this.pnlController.Controls.Add(this.txtGateway2);
			this.pnlController.Controls.Add(this.txtGateway1);
			this.pnlController.Controls.Add(this.label1);
			this.pnlController.Controls.Add(this.cmdVersion);
			this.pnlController.Controls.Add(this.cmdPrime);
			this.pnlController.Controls.Add(this.nudLevel);
			this.pnlController.Controls.Add(this.lblLevel);
			this.pnlController.Controls.Add(this.lblTrace);
			this.pnlController.Controls.Add(this.cboTrace);
			this.pnlController.Controls.Add(this.lblMode);
			this.pnlController.Controls.Add(this.optRun);
			this.pnlController.Controls.Add(this.optStop);
			this.pnlController.Controls.Add(this.cmdLoopB);
			this.pnlController.Controls.Add(this.cmdStatus);
			this.pnlController.Controls.Add(this.txtMask4);
			this.pnlController.Controls.Add(this.txtMask3);
			this.pnlController.Controls.Add(this.txtMask2);
			this.pnlController.Controls.Add(this.txtIP4);
			this.pnlController.Controls.Add(this.txtIP3);
			this.pnlController.Controls.Add(this.txtLocation);
			this.pnlController.Controls.Add(this.txtIP2);
			this.pnlController.Controls.Add(this.txtPort);
			this.pnlController.Controls.Add(this.txtLoopB);
			this.pnlController.Controls.Add(this.txtLoopA);
			this.pnlController.Controls.Add(this.txtSiteCode);
			this.pnlController.Controls.Add(this.txtType);
			this.pnlController.Controls.Add(this.txtDescription);
			this.pnlController.Controls.Add(this.txtMask1);
			this.pnlController.Controls.Add(this.txtIP1);
			this.pnlController.Controls.Add(this.txtMAC);
			this.pnlController.Controls.Add(this.txtPanelID);
			this.pnlController.Controls.Add(this.lblLocation);
			this.pnlController.Controls.Add(this.lblPort);
			this.pnlController.Controls.Add(this.lblLoopB);
			this.pnlController.Controls.Add(this.lblLoopA);
			this.pnlController.Controls.Add(this.lblSiteCode);
			this.pnlController.Controls.Add(this.cmdOff);
			this.pnlController.Controls.Add(this.cmdLoopA);
			this.pnlController.Controls.Add(this.cmdUpdate);
			this.pnlController.Controls.Add(this.lblType);
			this.pnlController.Controls.Add(this.lblDescription);
			this.pnlController.Controls.Add(this.lblMask);
			this.pnlController.Controls.Add(this.lblIP);
			this.pnlController.Controls.Add(this.lblMAC);
			this.pnlController.Controls.Add(this.lblID);
			this.pnlController.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.pnlController.Location = new System.Drawing.Point(0, 225);
			this.pnlController.Name = "pnlController";
			this.pnlController.Size = new System.Drawing.Size(871, 315);
			this.pnlController.TabIndex = 2;
			// 
			// chkNVRefresh
			// 
			this.chkNVRefresh.AutoSize = true;
			this.chkNVRefresh.Location = new System.Drawing.Point(564, 110);
			this.chkNVRefresh.Name = "chkNVRefresh";
			this.chkNVRefresh.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.chkNVRefresh.Size = new System.Drawing.Size(152, 17);
			this.chkNVRefresh.TabIndex = 30;
			this.chkNVRefresh.Text = "Refresh sensors at start up";
			this.chkNVRefresh.UseVisualStyleBackColor = true;
			// 
			// numNVDelay
			// 
			this.numNVDelay.Location = new System.Drawing.Point(648, 78);
			this.numNVDelay.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
			this.numNVDelay.Minimum = new decimal(new int[] {
            10,
            0,
            0,
            0});
			this.numNVDelay.Name = "numNVDelay";
			this.numNVDelay.Size = new System.Drawing.Size(68, 20);
			this.numNVDelay.TabIndex = 29;
			this.numNVDelay.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
			// 
			// label5
			// 
			this.label5.AutoSize = true;
			this.label5.Location = new System.Drawing.Point(587, 81);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(55, 13);
			this.label5.TabIndex = 57;
			this.label5.Text = "NV Delay:";
			// 
			// txtDataAddress4
			// 
			this.txtDataAddress4.Location = new System.Drawing.Point(232, 170);
			this.txtDataAddress4.MaxLength = 3;
			this.txtDataAddress4.Name = "txtDataAddress4";
			this.txtDataAddress4.Size = new System.Drawing.Size(32, 20);
			this.txtDataAddress4.TabIndex = 15;
			// 
			// txtDataAddress3
			// 
			this.txtDataAddress3.Location = new System.Drawing.Point(192, 170);
			this.txtDataAddress3.MaxLength = 3;
			this.txtDataAddress3.Name = "txtDataAddress3";
			this.txtDataAddress3.Size = new System.Drawing.Size(32, 20);
			this.txtDataAddress3.TabIndex = 14;
			// 
			// txtDataAddress2
			// 
			this.txtDataAddress2.Location = new System.Drawing.Point(152, 170);
			this.txtDataAddress2.MaxLength = 3;
			this.txtDataAddress2.Name = "txtDataAddress2";
			this.txtDataAddress2.Size = new System.Drawing.Size(32, 20);
			this.txtDataAddress2.TabIndex = 13;
			// 
			// txtDataAddress1
			// 
			this.txtDataAddress1.Location = new System.Drawing.Point(112, 170);
			this.txtDataAddress1.MaxLength = 3;
			this.txtDataAddress1.Name = "txtDataAddress1";
			this.txtDataAddress1.Size = new System.Drawing.Size(32, 20);
			this.txtDataAddress1.TabIndex = 12;
			// 
			// label4
			// 
			this.label4.BackColor = System.Drawing.Color.Transparent;
			this.label4.ForeColor = System.Drawing.SystemColors.ControlText;
			this.label4.Location = new System.Drawing.Point(10, 170);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(94, 20);
			this.label4.TabIndex = 52;
			this.label4.Text = "Data collection:";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// chkProfileStart
			// 
			this.chkProfileStart.AutoSize = true;
			this.chkProfileStart.Location = new System.Drawing.Point(572, 143);
			this.chkProfileStart.Name = "chkProfileStart";
			this.chkProfileStart.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.chkProfileStart.Size = new System.Drawing.Size(144, 17);
			this.chkProfileStart.TabIndex = 31;
			this.chkProfileStart.Text = "Refresh profile at start up";
			this.chkProfileStart.UseVisualStyleBackColor = true;
			// 
			// numDelay
			// 
			this.numDelay.Location = new System.Drawing.Point(648, 44);
			this.numDelay.Maximum = new decimal(new int[] {
            255,
            0,
            0,
            0});
			this.numDelay.Minimum = new decimal(new int[] {
            10,
            0,
            0,
            0});
			this.numDelay.Name = "numDelay";
			this.numDelay.Size = new System.Drawing.Size(68, 20);
			this.numDelay.TabIndex = 28;
			this.numDelay.Value = new decimal(new int[] {
            50,
            0,
            0,
            0});
			// 
			// label3
			// 
			this.label3.AutoSize = true;
			this.label3.Location = new System.Drawing.Point(580, 46);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(62, 13);
			this.label3.TabIndex = 49;
			this.label3.Text = "ECD Delay:";
			// 
			// label2
			// 
			this.label2.BackColor = System.Drawing.Color.Transparent;
			this.label2.ForeColor = System.Drawing.SystemColors.ControlText;
			this.label2.Location = new System.Drawing.Point(284, 235);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(100, 20);
			this.label2.TabIndex = 47;
			this.label2.Text = "Status broadcast:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// cboUDP
			// 
			this.cboUDP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboUDP.Items.AddRange(new object[] {
            "DMS OFF",
            "DMS ON"});
			this.cboUDP.Location = new System.Drawing.Point(392, 235);
			this.cboUDP.Name = "cboUDP";
			this.cboUDP.Size = new System.Drawing.Size(112, 21);
			this.cboUDP.TabIndex = 26;
			// 
			// txtGateway4
			// 
			this.txtGateway4.Location = new System.Drawing.Point(232, 139);
			this.txtGateway4.MaxLength = 3;
			this.txtGateway4.Name = "txtGateway4";
			this.txtGateway4.Size = new System.Drawing.Size(32, 20);
			this.txtGateway4.TabIndex = 11;
			this.txtGateway4.TextChanged += new System.EventHandler(this.txtIP1_TextChanged);
			// 
			// txtGateway3
			// 
			this.txtGateway3.Location = new System.Drawing.Point(192, 139);
			this.txtGateway3.MaxLength = 3;
			this.txtGateway3.Name = "txtGateway3";
			this.txtGateway3.Size = new System.Drawing.Size(32, 20);
			this.txtGateway3.TabIndex = 10;
			this.txtGateway3.TextChanged += new System.EventHandler(this.txtIP1_TextChanged);
			// 
			// txtGateway2
			// 
			this.txtGateway2.Location = new System.Drawing.Point(152, 139);
			this.txtGateway2.MaxLength = 3;
			this.txtGateway2.Name = "txtGateway2";
			this.txtGateway2.Size = new System.Drawing.Size(32, 20);
			this.txtGateway2.TabIndex = 9;
			this.txtGateway2.TextChanged += new System.EventHandler(this.txtIP1_TextChanged);
			// 
			// txtGateway1
			// 
			this.txtGateway1.Location = new System.Drawing.Point(112, 139);
			this.txtGateway1.MaxLength = 3;
			this.txtGateway1.Name = "txtGateway1";
			this.txtGateway1.Size = new System.Drawing.Size(32, 20);
			this.txtGateway1.TabIndex = 8;
			this.txtGateway1.TextChanged += new System.EventHandler(this.txtIP1_TextChanged);
			// 
			// label1
			// 
			this.label1.BackColor = System.Drawing.Color.Transparent;
			this.label1.ForeColor = System.Drawing.SystemColors.ControlText;
			this.label1.Location = new System.Drawing.Point(10, 139);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(94, 20);
			this.label1.TabIndex = 42;
			this.label1.Text = "Default Gateway:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// cmdVersion
			// 
			this.cmdVersion.Enabled = false;
			this.cmdVersion.Location = new System.Drawing.Point(874, 6);
			this.cmdVersion.Name = "cmdVersion";
			this.cmdVersion.Size = new System.Drawing.Size(80, 32);
			this.cmdVersion.TabIndex = 41;
			this.cmdVersion.Text = "Version";
			this.cmdVersion.UseVisualStyleBackColor = true;
			this.cmdVersion.Visible = false;
			// 
			// cmdPrime
			// 
			this.cmdPrime.Enabled = false;
			this.cmdPrime.Location = new System.Drawing.Point(875, 46);
			this.cmdPrime.Name = "cmdPrime";
			this.cmdPrime.Size = new System.Drawing.Size(79, 32);
			this.cmdPrime.TabIndex = 40;
			this.cmdPrime.Text = "Prime";
			this.cmdPrime.UseVisualStyleBackColor = true;
			this.cmdPrime.Visible = false;
			// 
			// nudLevel
			// 
			this.nudLevel.Location = new System.Drawing.Point(392, 140);
			this.nudLevel.Maximum = new decimal(new int[] {
            234,
            0,
            0,
            0});
			this.nudLevel.Minimum = new decimal(new int[] {
            20,
            0,
            0,
            -2147483648});
			this.nudLevel.Name = "nudLevel";
			this.nudLevel.Size = new System.Drawing.Size(56, 20);
			this.nudLevel.TabIndex = 23;
			// 
			// lblLevel
			// 
			this.lblLevel.BackColor = System.Drawing.Color.Transparent;
			this.lblLevel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblLevel.Location = new System.Drawing.Point(296, 140);
			this.lblLevel.Name = "lblLevel";
			this.lblLevel.Size = new System.Drawing.Size(88, 20);
			this.lblLevel.TabIndex = 29;
			this.lblLevel.Text = "Level:";
			this.lblLevel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblTrace
			// 
			this.lblTrace.BackColor = System.Drawing.Color.Transparent;
			this.lblTrace.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblTrace.Location = new System.Drawing.Point(24, 273);
			this.lblTrace.Name = "lblTrace";
			this.lblTrace.Size = new System.Drawing.Size(80, 20);
			this.lblTrace.TabIndex = 19;
			this.lblTrace.Text = "Trace:";
			this.lblTrace.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// cboTrace
			// 
			this.cboTrace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboTrace.Items.AddRange(new object[] {
            "Trace OFF",
            "Trace ON"});
			this.cboTrace.Location = new System.Drawing.Point(112, 273);
			this.cboTrace.Name = "cboTrace";
			this.cboTrace.Size = new System.Drawing.Size(112, 21);
			this.cboTrace.TabIndex = 18;
			// 
			// lblMode
			// 
			this.lblMode.BackColor = System.Drawing.Color.Transparent;
			this.lblMode.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblMode.Location = new System.Drawing.Point(24, 240);
			this.lblMode.Name = "lblMode";
			this.lblMode.Size = new System.Drawing.Size(80, 20);
			this.lblMode.TabIndex = 16;
			this.lblMode.Text = "Mode:";
			this.lblMode.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// optRun
			// 
			this.optRun.Location = new System.Drawing.Point(184, 241);
			this.optRun.Name = "optRun";
			this.optRun.Size = new System.Drawing.Size(56, 20);
			this.optRun.TabIndex = 17;
			this.optRun.Text = "Run";
			// 
			// optStop
			// 
			this.optStop.Location = new System.Drawing.Point(112, 241);
			this.optStop.Name = "optStop";
			this.optStop.Size = new System.Drawing.Size(56, 20);
			this.optStop.TabIndex = 16;
			this.optStop.Text = "Stop";
			// 
			// cmdLoopB
			// 
			this.cmdLoopB.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdLoopB.BackColor = System.Drawing.SystemColors.Control;
			this.cmdLoopB.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdLoopB.ImageIndex = 2;
			this.cmdLoopB.ImageList = this.imlLights;
			this.cmdLoopB.Location = new System.Drawing.Point(768, 86);
			this.cmdLoopB.Name = "cmdLoopB";
			this.cmdLoopB.Size = new System.Drawing.Size(96, 32);
			this.cmdLoopB.TabIndex = 34;
			this.cmdLoopB.Text = "DALI B";
			this.cmdLoopB.UseVisualStyleBackColor = false;
			this.cmdLoopB.Click += new System.EventHandler(this.cmdLoopB_Click);
			// 
			// cmdStatus
			// 
			this.cmdStatus.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdStatus.BackColor = System.Drawing.SystemColors.Control;
			this.cmdStatus.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdStatus.ImageIndex = 4;
			this.cmdStatus.ImageList = this.imlLights;
			this.cmdStatus.Location = new System.Drawing.Point(768, 166);
			this.cmdStatus.Name = "cmdStatus";
			this.cmdStatus.Size = new System.Drawing.Size(96, 32);
			this.cmdStatus.TabIndex = 36;
			this.cmdStatus.Text = "Status";
			this.cmdStatus.UseVisualStyleBackColor = false;
			this.cmdStatus.Click += new System.EventHandler(this.cmdUrl_Click);
			// 
			// txtMask4
			// 
			this.txtMask4.Location = new System.Drawing.Point(232, 108);
			this.txtMask4.MaxLength = 3;
			this.txtMask4.Name = "txtMask4";
			this.txtMask4.Size = new System.Drawing.Size(32, 20);
			this.txtMask4.TabIndex = 7;
			this.txtMask4.TextChanged += new System.EventHandler(this.txtIP1_TextChanged);
			// 
			// txtMask3
			// 
			this.txtMask3.Location = new System.Drawing.Point(192, 108);
			this.txtMask3.MaxLength = 3;
			this.txtMask3.Name = "txtMask3";
			this.txtMask3.Size = new System.Drawing.Size(32, 20);
			this.txtMask3.TabIndex = 6;
			this.txtMask3.TextChanged += new System.EventHandler(this.txtIP1_TextChanged);
			// 
			// txtMask2
			// 
			this.txtMask2.Location = new System.Drawing.Point(152, 108);
			this.txtMask2.MaxLength = 3;
			this.txtMask2.Name = "txtMask2";
			this.txtMask2.Size = new System.Drawing.Size(32, 20);
			this.txtMask2.TabIndex = 5;
			this.txtMask2.TextChanged += new System.EventHandler(this.txtIP1_TextChanged);
			// 
			// txtIP4
			// 
			this.txtIP4.Location = new System.Drawing.Point(232, 76);
			this.txtIP4.MaxLength = 3;
			this.txtIP4.Name = "txtIP4";
			this.txtIP4.Size = new System.Drawing.Size(32, 20);
			this.txtIP4.TabIndex = 3;
			this.txtIP4.TextChanged += new System.EventHandler(this.txtIP1_TextChanged);
			// 
			// txtIP3
			// 
			this.txtIP3.Location = new System.Drawing.Point(192, 76);
			this.txtIP3.MaxLength = 3;
			this.txtIP3.Name = "txtIP3";
			this.txtIP3.Size = new System.Drawing.Size(32, 20);
			this.txtIP3.TabIndex = 2;
			this.txtIP3.TextChanged += new System.EventHandler(this.txtIP1_TextChanged);
			// 
			// txtLocation
			// 
			this.txtLocation.Location = new System.Drawing.Point(392, 108);
			this.txtLocation.MaxLength = 10;
			this.txtLocation.Name = "txtLocation";
			this.txtLocation.Size = new System.Drawing.Size(88, 20);
			this.txtLocation.TabIndex = 22;
			// 
			// txtIP2
			// 
			this.txtIP2.Location = new System.Drawing.Point(152, 76);
			this.txtIP2.MaxLength = 3;
			this.txtIP2.Name = "txtIP2";
			this.txtIP2.Size = new System.Drawing.Size(32, 20);
			this.txtIP2.TabIndex = 1;
			this.txtIP2.TextChanged += new System.EventHandler(this.txtIP1_TextChanged);
			// 
			// txtPort
			// 
			this.txtPort.BackColor = System.Drawing.SystemColors.Info;
			this.txtPort.Location = new System.Drawing.Point(112, 209);
			this.txtPort.MaxLength = 5;
			this.txtPort.Name = "txtPort";
			this.txtPort.ReadOnly = true;
			this.txtPort.Size = new System.Drawing.Size(56, 20);
			this.txtPort.TabIndex = 200;
			this.txtPort.TabStop = false;
			this.txtPort.Text = "1001";
			// 
			// txtLoopB
			// 
			this.txtLoopB.Location = new System.Drawing.Point(392, 204);
			this.txtLoopB.MaxLength = 10;
			this.txtLoopB.Name = "txtLoopB";
			this.txtLoopB.Size = new System.Drawing.Size(88, 20);
			this.txtLoopB.TabIndex = 25;
			// 
			// txtLoopA
			// 
			this.txtLoopA.Location = new System.Drawing.Point(392, 172);
			this.txtLoopA.MaxLength = 10;
			this.txtLoopA.Name = "txtLoopA";
			this.txtLoopA.Size = new System.Drawing.Size(88, 20);
			this.txtLoopA.TabIndex = 24;
			// 
			// txtSiteCode
			// 
			this.txtSiteCode.Location = new System.Drawing.Point(392, 12);
			this.txtSiteCode.MaxLength = 10;
			this.txtSiteCode.Name = "txtSiteCode";
			this.txtSiteCode.Size = new System.Drawing.Size(56, 20);
			this.txtSiteCode.TabIndex = 19;
			// 
			// txtType
			// 
			this.txtType.BackColor = System.Drawing.SystemColors.Info;
			this.txtType.Location = new System.Drawing.Point(112, 12);
			this.txtType.Name = "txtType";
			this.txtType.ReadOnly = true;
			this.txtType.Size = new System.Drawing.Size(152, 20);
			this.txtType.TabIndex = 200;
			this.txtType.TabStop = false;
			// 
			// txtDescription
			// 
			this.txtDescription.Location = new System.Drawing.Point(392, 76);
			this.txtDescription.MaxLength = 30;
			this.txtDescription.Name = "txtDescription";
			this.txtDescription.Size = new System.Drawing.Size(152, 20);
			this.txtDescription.TabIndex = 21;
			// 
			// txtMask1
			// 
			this.txtMask1.Location = new System.Drawing.Point(112, 108);
			this.txtMask1.MaxLength = 3;
			this.txtMask1.Name = "txtMask1";
			this.txtMask1.Size = new System.Drawing.Size(32, 20);
			this.txtMask1.TabIndex = 4;
			this.txtMask1.TextChanged += new System.EventHandler(this.txtIP1_TextChanged);
			// 
			// txtIP1
			// 
			this.txtIP1.Location = new System.Drawing.Point(112, 76);
			this.txtIP1.MaxLength = 3;
			this.txtIP1.Name = "txtIP1";
			this.txtIP1.Size = new System.Drawing.Size(32, 20);
			this.txtIP1.TabIndex = 0;
			this.txtIP1.TextChanged += new System.EventHandler(this.txtIP1_TextChanged);
			// 
			// txtMAC
			// 
			this.txtMAC.BackColor = System.Drawing.SystemColors.Info;
			this.txtMAC.Location = new System.Drawing.Point(112, 44);
			this.txtMAC.Name = "txtMAC";
			this.txtMAC.ReadOnly = true;
			this.txtMAC.Size = new System.Drawing.Size(152, 20);
			this.txtMAC.TabIndex = 200;
			this.txtMAC.TabStop = false;
			// 
			// txtPanelID
			// 
			this.txtPanelID.Location = new System.Drawing.Point(392, 44);
			this.txtPanelID.MaxLength = 5;
			this.txtPanelID.Name = "txtPanelID";
			this.txtPanelID.Size = new System.Drawing.Size(56, 20);
			this.txtPanelID.TabIndex = 20;
			this.txtPanelID.TextChanged += new System.EventHandler(this.txtPanelID_TextChanged);
			// 
			// lblLocation
			// 
			this.lblLocation.BackColor = System.Drawing.Color.Transparent;
			this.lblLocation.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblLocation.Location = new System.Drawing.Point(296, 108);
			this.lblLocation.Name = "lblLocation";
			this.lblLocation.Size = new System.Drawing.Size(88, 20);
			this.lblLocation.TabIndex = 27;
			this.lblLocation.Text = "Location:";
			this.lblLocation.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblPort
			// 
			this.lblPort.BackColor = System.Drawing.Color.Transparent;
			this.lblPort.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblPort.Location = new System.Drawing.Point(24, 209);
			this.lblPort.Name = "lblPort";
			this.lblPort.Size = new System.Drawing.Size(80, 20);
			this.lblPort.TabIndex = 14;
			this.lblPort.Text = "Port Number:";
			this.lblPort.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblLoopB
			// 
			this.lblLoopB.BackColor = System.Drawing.Color.Transparent;
			this.lblLoopB.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblLoopB.Location = new System.Drawing.Point(296, 204);
			this.lblLoopB.Name = "lblLoopB";
			this.lblLoopB.Size = new System.Drawing.Size(88, 20);
			this.lblLoopB.TabIndex = 33;
			this.lblLoopB.Text = "DALI B:";
			this.lblLoopB.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblLoopA
			// 
			this.lblLoopA.BackColor = System.Drawing.Color.Transparent;
			this.lblLoopA.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblLoopA.Location = new System.Drawing.Point(296, 172);
			this.lblLoopA.Name = "lblLoopA";
			this.lblLoopA.Size = new System.Drawing.Size(88, 20);
			this.lblLoopA.TabIndex = 31;
			this.lblLoopA.Text = "DALI A:";
			this.lblLoopA.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblSiteCode
			// 
			this.lblSiteCode.BackColor = System.Drawing.Color.Transparent;
			this.lblSiteCode.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblSiteCode.Location = new System.Drawing.Point(296, 12);
			this.lblSiteCode.Name = "lblSiteCode";
			this.lblSiteCode.Size = new System.Drawing.Size(88, 20);
			this.lblSiteCode.TabIndex = 21;
			this.lblSiteCode.Text = "Site Code:";
			this.lblSiteCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// cmdOff
			// 
			this.cmdOff.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdOff.BackColor = System.Drawing.SystemColors.Control;
			this.cmdOff.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdOff.ImageIndex = 0;
			this.cmdOff.ImageList = this.imlLights;
			this.cmdOff.Location = new System.Drawing.Point(768, 126);
			this.cmdOff.Name = "cmdOff";
			this.cmdOff.Size = new System.Drawing.Size(96, 32);
			this.cmdOff.TabIndex = 35;
			this.cmdOff.Text = "OFF";
			this.cmdOff.UseVisualStyleBackColor = false;
			this.cmdOff.Click += new System.EventHandler(this.cmdOff_Click);
			// 
			// cmdLoopA
			// 
			this.cmdLoopA.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdLoopA.BackColor = System.Drawing.SystemColors.Control;
			this.cmdLoopA.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdLoopA.ImageIndex = 2;
			this.cmdLoopA.ImageList = this.imlLights;
			this.cmdLoopA.Location = new System.Drawing.Point(768, 46);
			this.cmdLoopA.Name = "cmdLoopA";
			this.cmdLoopA.Size = new System.Drawing.Size(96, 32);
			this.cmdLoopA.TabIndex = 33;
			this.cmdLoopA.Text = "DALI A";
			this.cmdLoopA.UseVisualStyleBackColor = false;
			this.cmdLoopA.Click += new System.EventHandler(this.cmdLoopA_Click);
			// 
			// cmdUpdate
			// 
			this.cmdUpdate.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.cmdUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.cmdUpdate.ImageIndex = 3;
			this.cmdUpdate.ImageList = this.imlLights;
			this.cmdUpdate.Location = new System.Drawing.Point(768, 6);
			this.cmdUpdate.Name = "cmdUpdate";
			this.cmdUpdate.Size = new System.Drawing.Size(96, 32);
			this.cmdUpdate.TabIndex = 32;
			this.cmdUpdate.Text = "Update";
			this.cmdUpdate.Click += new System.EventHandler(this.cmdUpdate_Click);
			// 
			// lblType
			// 
			this.lblType.BackColor = System.Drawing.Color.Transparent;
			this.lblType.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblType.Location = new System.Drawing.Point(24, 12);
			this.lblType.Name = "lblType";
			this.lblType.Size = new System.Drawing.Size(80, 20);
			this.lblType.TabIndex = 0;
			this.lblType.Text = "Model Name:";
			this.lblType.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblDescription
			// 
			this.lblDescription.BackColor = System.Drawing.Color.Transparent;
			this.lblDescription.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblDescription.Location = new System.Drawing.Point(296, 76);
			this.lblDescription.Name = "lblDescription";
			this.lblDescription.Size = new System.Drawing.Size(88, 20);
			this.lblDescription.TabIndex = 25;
			this.lblDescription.Text = "Description:";
			this.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblMask
			// 
			this.lblMask.BackColor = System.Drawing.Color.Transparent;
			this.lblMask.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblMask.Location = new System.Drawing.Point(24, 108);
			this.lblMask.Name = "lblMask";
			this.lblMask.Size = new System.Drawing.Size(80, 20);
			this.lblMask.TabIndex = 9;
			this.lblMask.Text = "Subnet Mask:";
			this.lblMask.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblIP
			// 
			this.lblIP.BackColor = System.Drawing.Color.Transparent;
			this.lblIP.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblIP.Location = new System.Drawing.Point(24, 76);
			this.lblIP.Name = "lblIP";
			this.lblIP.Size = new System.Drawing.Size(80, 20);
			this.lblIP.TabIndex = 4;
			this.lblIP.Text = "IP Address:";
			this.lblIP.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblMAC
			// 
			this.lblMAC.BackColor = System.Drawing.Color.Transparent;
			this.lblMAC.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblMAC.Location = new System.Drawing.Point(24, 44);
			this.lblMAC.Name = "lblMAC";
			this.lblMAC.Size = new System.Drawing.Size(80, 20);
			this.lblMAC.TabIndex = 2;
			this.lblMAC.Text = "MAC Address:";
			this.lblMAC.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// lblID
			// 
			this.lblID.BackColor = System.Drawing.Color.Transparent;
			this.lblID.ForeColor = System.Drawing.SystemColors.ControlText;
			this.lblID.Location = new System.Drawing.Point(296, 44);
			this.lblID.Name = "lblID";
			this.lblID.Size = new System.Drawing.Size(88, 20);
			this.lblID.TabIndex = 23;
			this.lblID.Text = "Controller ID:";
			this.lblID.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// toolBar
			// 
			this.toolBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
			this.toolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat;
			this.toolBar.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.tbbSearch,
            this.tbbStatus,
            this.tbbMonitor,
            this.tbbUpgrade,
            this.tbbMaintenance,
            this.tbHelp});
			this.toolBar.Divider = false;
			this.toolBar.Dock = System.Windows.Forms.DockStyle.None;
			this.toolBar.DropDownArrows = true;
			this.toolBar.ImageList = this.imlIcons;
			this.toolBar.Location = new System.Drawing.Point(0, 0);
			this.toolBar.Name = "toolBar";
			this.toolBar.ShowToolTips = true;
			this.toolBar.Size = new System.Drawing.Size(871, 50);
			this.toolBar.TabIndex = 0;
			this.toolBar.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right;
			this.toolBar.Wrappable = false;
			this.toolBar.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.toolBar_ButtonClick);
			// 
			// tbbSearch
			// 
			this.tbbSearch.DropDownMenu = this.mnuSearch;
			this.tbbSearch.ImageIndex = 0;
			this.tbbSearch.Name = "tbbSearch";
			this.tbbSearch.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton;
			this.tbbSearch.Text = "Search";
			this.tbbSearch.ToolTipText = "Search network for Controllers";
			// 
			// mnuSearch
			// 
			this.mnuSearch.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuSearchAll,
            this.mnuSearchAlarms,
            this.mnuSearchOK,
            this.mnuSearchLevel,
            this.mnuSearchAddress});
			this.mnuSearch.Popup += new System.EventHandler(this.mnuSearch_Popup);
			// 
			// mnuSearchAll
			// 
			this.mnuSearchAll.Index = 0;
			this.mnuSearchAll.Text = "All controllers";
			this.mnuSearchAll.Click += new System.EventHandler(this.mnuSearchAll_Click);
			// 
			// mnuSearchAlarms
			// 
			this.mnuSearchAlarms.Index = 1;
			this.mnuSearchAlarms.Text = "Controllers in alarm";
			this.mnuSearchAlarms.Click += new System.EventHandler(this.mnuSearchAlarms_Click);
			// 
			// mnuSearchOK
			// 
			this.mnuSearchOK.Index = 2;
			this.mnuSearchOK.Text = "Controllers without alarms";
			this.mnuSearchOK.Click += new System.EventHandler(this.mnuSearchOK_Click);
			// 
			// mnuSearchLevel
			// 
			this.mnuSearchLevel.Index = 3;
			this.mnuSearchLevel.Text = "Controllers on level...";
			this.mnuSearchLevel.Click += new System.EventHandler(this.mnuSearchLevel_Click);
			// 
			// mnuSearchAddress
			// 
			this.mnuSearchAddress.Index = 4;
			this.mnuSearchAddress.Text = "Target address";
			this.mnuSearchAddress.Click += new System.EventHandler(this.mnuSearchAddress_Click);
			// 
			// tbbStatus
			// 
			this.tbbStatus.ImageIndex = 2;
			this.tbbStatus.Name = "tbbStatus";
			this.tbbStatus.Text = "Status";
			// 
			// tbbMonitor
			// 
			this.tbbMonitor.DropDownMenu = this.mnuTrace;
			this.tbbMonitor.ImageIndex = 1;
			this.tbbMonitor.Name = "tbbMonitor";
			this.tbbMonitor.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton;
			this.tbbMonitor.Text = "Trace";
			this.tbbMonitor.ToolTipText = "Monitor network for controller operation";
			// 
			// mnuTrace
			// 
			this.mnuTrace.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuAllTraceON,
            this.mnuAllTraceOff,
            this.mnuTraceOn,
            this.mnuTraceOff});
			// 
			// mnuAllTraceON
			// 
			this.mnuAllTraceON.Index = 0;
			this.mnuAllTraceON.Text = "All controllers ON";
			this.mnuAllTraceON.Click += new System.EventHandler(this.mnuAllTraceOn_Click);
			// 
			// mnuAllTraceOff
			// 
			this.mnuAllTraceOff.Index = 1;
			this.mnuAllTraceOff.Text = "All controllers OFF";
			this.mnuAllTraceOff.Click += new System.EventHandler(this.mnuAllTraceOff_Click);
			// 
			// mnuTraceOn
			// 
			this.mnuTraceOn.Index = 2;
			this.mnuTraceOn.Text = "Selected controller ON";
			this.mnuTraceOn.Click += new System.EventHandler(this.mnuTraceOn_Click);
			// 
			// mnuTraceOff
			// 
			this.mnuTraceOff.Index = 3;
			this.mnuTraceOff.Text = "Selected controller OFF";
			this.mnuTraceOff.Click += new System.EventHandler(this.mnuTraceOff_Click);
			// 
			// tbbUpgrade
			// 
			this.tbbUpgrade.DropDownMenu = this.mnuEdit;
			this.tbbUpgrade.ImageIndex = 2;
			this.tbbUpgrade.Name = "tbbUpgrade";
			this.tbbUpgrade.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton;
			this.tbbUpgrade.Text = "Upgrade";
			this.tbbUpgrade.ToolTipText = "Upgrade controller firmware";
			this.tbbUpgrade.Visible = false;
			// 
			// mnuEdit
			// 
			this.mnuEdit.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.mnuEditBMUpdate});
			// 
			// mnuEditBMUpdate
			// 
			this.mnuEditBMUpdate.Index = 0;
			this.mnuEditBMUpdate.Text = "Firmware utility";
			this.mnuEditBMUpdate.Click += new System.EventHandler(this.mnuEditBMUpdate_Click);
			// 
			// tbbMaintenance
			// 
			this.tbbMaintenance.DropDownMenu = this.mnuEdit;
			this.tbbMaintenance.ImageIndex = 3;
			this.tbbMaintenance.Name = "tbbMaintenance";
			this.tbbMaintenance.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton;
			this.tbbMaintenance.Text = "Edit";
			// 
			// tbHelp
			// 
			this.tbHelp.ImageIndex = 5;
			this.tbHelp.Name = "tbHelp";
			this.tbHelp.Text = "Help";
			// 
			// imlIcons
			// 
			this.imlIcons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imlIcons.ImageStream")));
			this.imlIcons.TransparentColor = System.Drawing.Color.Transparent;
			this.imlIcons.Images.SetKeyName(0, "");
			this.imlIcons.Images.SetKeyName(1, "");
			this.imlIcons.Images.SetKeyName(2, "");
			this.imlIcons.Images.SetKeyName(3, "");
			this.imlIcons.Images.SetKeyName(4, "");
			this.imlIcons.Images.SetKeyName(5, "help_32.png");
			// 
			// helpProvider1
			// 
			this.helpProvider1.HelpNamespace = "C:\\Documents and Settings\\jdoe\\My Documents\\Visual Studio 2008\\Projects\\D" +
				"ALI\\DALI Manager\\UDPChat\\bin\\Debug\\CYBEVIO MANAGER HELP.HLP";
			// 
			// transBox1
			// 
			this.transBox1.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
			this.transBox1.Image = ((System.Drawing.Image)(BMDALI_Manager.Properties.Resources.dali_control_Grey_small8));
			this.transBox1.Location = new System.Drawing.Point(687, 0);
			this.transBox1.Name = "transBox1";
			this.transBox1.Size = new System.Drawing.Size(186, 50);
			this.transBox1.TabIndex = 3;
			// 
			// chkBroadcastUpdate
			// 
			this.chkBroadcastUpdate.AutoSize = true;
			this.chkBroadcastUpdate.Location = new System.Drawing.Point(606, 15);
			this.chkBroadcastUpdate.Name = "chkBroadcastUpdate";
			this.chkBroadcastUpdate.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
			this.chkBroadcastUpdate.Size = new System.Drawing.Size(110, 17);
			this.chkBroadcastUpdate.TabIndex = 27;
			this.chkBroadcastUpdate.Text = "Broadcast update";
			this.chkBroadcastUpdate.UseVisualStyleBackColor = true;
			this.chkBroadcastUpdate.Click += new System.EventHandler(this.chkBroadcastUpdate_Click);
			// 
			// frmMain
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(871, 540);
			this.Controls.Add(this.transBox1);
			this.Controls.Add(this.pnlController);
			this.Controls.Add(this.lvModules);
			this.Controls.Add(this.toolBar);
			this.ForeColor = System.Drawing.SystemColors.ControlText;
			this.HelpButton = true;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "frmMain";
			this.Text = "DCBM Controller Manager";
			this.Load += new System.EventHandler(this.frmMain_Load);
			this.SizeChanged += new System.EventHandler(this.frmMain_SizeChanged);
			this.pnlController.ResumeLayout(false);
			this.pnlController.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.numNVDelay)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numDelay)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.nudLevel)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		
		#region "Main program"
		/// <summary>
		/// Windows Forms needs a single-threaded apartment on its UI thread.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			Application.Run(new frmMain());
		}

		#endregion

		#region Form event handlers

		private void frmMain_Load(object sender, System.EventArgs e)
		{
			// Only 1 instance of this application is allowed.  So if there
			// are 2 instances running, must exit immediately
			string procName = System.Diagnostics.Process.GetCurrentProcess().ProcessName;
			// Matches on process name only, so any running process with the same name counts.
			System.Diagnostics.Process[] pl = System.Diagnostics.Process.GetProcessesByName(procName);

			// The current process is itself one of the matches, so more than one means another
			// copy is running.
			if (pl.Length > 1)
			{
				MessageBox.Show("Application is already running", "Stop", MessageBoxButtons.OK, MessageBoxIcon.Hand);
				Application.Exit();
				Application.ExitThread();
			}

			// The panel starts visible from the designer, so this first toggle hides it and lets
			// the list fill the window.
			ClearDetails();
			TogglePanel();
		}
		/// <summary>
		/// Binds UDP 1235, the same port the searches broadcast to. Any previous listener is closed
		/// first. If the bind fails, the error is logged and no thread is started.
		/// </summary>
		private void StartListener()
		{
			// Closing the old socket makes that thread's blocked Receive throw, which ends it
			// through Listen's catch.
			if (listener != null)
			{
				listener.Close();
			}
			try
			{
				// Binds port 1235 on any local interface. If the bind throws, no thread starts and
				// replies to the search are not seen.
				listener = new UdpClient(listenerIP);
			}
			catch (Exception ex)
			{
				System.Console.WriteLine(ex.Message);
				return;
			}

			m_PollThread = new Thread(new ThreadStart(Listen));
			m_PollThread.Priority = System.Threading.ThreadPriority.Highest;
			m_PollThread.Start();
		}
		private void cmdSearch_Click(object sender, System.EventArgs e)
		{
			System.Console.WriteLine("cmdSearch_Click");
		}
		private void cmdUpdate_Click(object sender, System.EventArgs e)
		{
			UpdateDetails();
		}
		/// <summary>
		/// Sends a command to the controller shown in the panel. The MAC check needs the 12 hex
		/// digits loaded by PrimeDetails; otherwise nothing is sent.
		/// </summary>
		private void cmdLoopA_Click(object sender, System.EventArgs e)
		{
			// check MAC length
			if (txtMAC.Text.Length < 12)
			{
				return;
			}
			string cmd;
			string Msg;

			cmd = "0100";
			// The MAC is embedded in the text and the IP comes from the panel boxes. Loop A, loop
			// B and off differ only in cmd ("0100", "0200", "0000") and in one field, which is
			// "05" for the loops and "00" for off.
			Msg = "$" + "00" + "00" + "14" + "02" + "7" + txtMAC.Text + cmd + "00" + "00" + "05"+ "00" + "00" + "00" + "*";
			Send(Msg, this.MakeIP());
		}

		private void cmdLoopB_Click(object sender, System.EventArgs e)
		{
			// check MAC length
			if (txtMAC.Text.Length < 12)
			{
				return;
			}
			string cmd;
			string Msg;

			cmd = "0200";
			Msg = "$" + "00" + "00" + "14" + "02" + "7" + txtMAC.Text + cmd + "00" + "00" + "05" + "00" + "00" + "00" + "*";
			Send(Msg, this.MakeIP());
		}

		private void cmdOff_Click(object sender, System.EventArgs e)
		{
			// check MAC length
			if (txtMAC.Text.Length < 12)
			{
				return;
			}
			string cmd;
			string Msg;

			cmd = "0000";
			Msg = "$" + "00" + "00" + "14" + "02" + "7" + txtMAC.Text + cmd + "00" + "00" + "00" + "00" + "00" + "00" + "*";
			Send(Msg, this.MakeIP());
		}
		private void cmdUrl_Click(object sender, System.EventArgs e)
		{
			OpenUrl();
		}
		private void lvModules_Click(object sender, System.EventArgs e)
		{
			PrimeDetails();
		}

		private void lvModules_ColumnClick(object sender, System.Windows.Forms.ColumnClickEventArgs e)
		{
			// Assigning a new comparer makes the ListView re-sort by the clicked column index.
			lvModules.ListViewItemSorter = new ListViewItemComparer(e.Column);
		}

		private void lvModules_DoubleClick(object sender, System.EventArgs e)
		{
			string app;
			// A "DC230" description opens the controller over FTP. Any other row starts the
			// monitor program on a database named from description and ID, e.g. "Hall" with ID 12
			// gives "Hall_12.mdb".
			string type = lvModules.FocusedItem.SubItems[VIEW_DESCRIPTION].Text.Trim();
			if (type == "DC230")
			{
				OpenFTP();
				return;
			}
			int moduleId = System.Convert.ToInt32(lvModules.FocusedItem.SubItems[VIEW_PANEL].Text);

			app = type + "_" + moduleId.ToString() + ".mdb";
			LaunchDALI(app);
		}

		private void lvModules_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			try
			{
				string	type = lvModules.FocusedItem.SubItems[VIEW_MODEL].Text;
			}
			catch
			{
			}
		}

		private void picLogo_Click(object sender, System.EventArgs e)
		{
		
		}
		private void cmdUploadBallast_Click(object sender, System.EventArgs e)
		{
			MessageBox.Show( this, "cmdUploadBallast");
		}

		private void cmdRestore_Click(object sender, System.EventArgs e)
		{
			MessageBox.Show( this, "cmdRestoreBallast");
		}

		#endregion

		#region Toolbar, Menu Items

		private void toolBar_ButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e)
		{
			// Cases are positions in toolBar.Buttons as added in InitializeComponent (Search,
			// Status, Trace, Upgrade, Edit, Help), so reordering the buttons changes which case
			// runs. Clicking the body of a drop-down button lands here, while the arrow only opens
			// its menu.
			switch(toolBar.Buttons.IndexOf(e.Button))
			{
				// Search
				case 0:
					if (!DoChallange())
					{
						return;
					}
					// Takes the same path as the "All controllers" menu item.
					mnuSearchAll.PerformClick();
					break;
				// Status
				case 1:
					OpenUrl();
					break;
				// Monitor
				case 2:
					if (!DoChallange())
					{
						return;
					}
					Launch("dcbmtrace.exe");
					break;
				
				// Upgrade
				case 3:	
					Launch("bmupdate.exe");
					break;

				// Maintenance
				case 4:
					TogglePanel();
					break;

				// Help
				case 5:
					DisplayHelp();
					break;
			}
		}

		private bool DoChallange()
		{
			// Returns true, so every guarded handler goes ahead.
			return true;

		}
		private void mnuSearchAll_Click(object sender, System.EventArgs e)
		{
			if (!DoChallange())
			{
				return;
			}
			// Old rows and panel values are cleared first, so the rows shown come only from
			// replies to this search.
			ClearDetails();
			lvModules.Items.Clear();

			// The listener is bound before the request goes out, so replies that arrive quickly
			// already have a bound port to land on.
			StartListener();

			/*
				Search data to inquire n388
				WhoAreYou

				<SOP> 0x0005 ZB(0x02) 0x00 ZF(0x400) <FF> <CC> <EOP>
			*/
			string Msg = "$00050200400FF00*";
			Send(Msg);
		}

		private void mnuSearchAlarms_Click(object sender, System.EventArgs e)
		{
			if (!DoChallange())
			{
				return;
			}
			ClearDetails();
			lvModules.Items.Clear();

			StartListener();

			/*
				Search data to inquire n388 with alarms
				WhoAreYou
				<SOP> 0x0005 ZB(0x02) 0x00 ZF(0x401) <FF> <CC> <EOP>
			*/
			string Msg = "$00050200401FF00*";
			Send(Msg);
		}

		private void mnuSearchOK_Click(object sender, System.EventArgs e)
		{
			if (!DoChallange())
			{
				return;
			}
			ClearDetails();
			lvModules.Items.Clear();
			
			StartListener();

			/*
				Search data to inquire n388 without alarms
				WhoAreYou
				<SOP> 0x0005 ZB(0x02) 0x00 ZF(0x402) <FF> <CC> <EOP>
			*/
			string Msg = "$00050200402FF00*";
			Send(Msg);
		}

		private void mnuSearchLevel_Click(object sender, System.EventArgs e)
		{
			if (!DoChallange())
			{
				return;
			}
			dlgLevel dlg = new dlgLevel();
			if (DialogResult.OK == dlg.ShowDialog())
			{
				// m_Level is read only when the dialog returns OK, so Cancel leaves the list as it
				// was.
				int	level	= dlg.m_Level;
				ClearDetails();
				lvModules.Items.Clear();
			
				StartListener();

				/*
					Search data to inquire n388 based on level
					WhoAreYou
					<SOP> 0x0005 ZB(0x02) 0x00 ZF(0x400) <Level> <CC> <EOP>
				*/
				string Msg = "$00050200400" +  level.ToString("X2") + "00*";
				// The level replaces the FF field as two uppercase hex digits, e.g. level 30 sends
				// "$000502004001E00*".
				Send(Msg);

			}
		}
		private void mnuAllTraceOn_Click(object sender, System.EventArgs e)
		{
			if (!DoChallange())
			{
				return;
			}

			/*
				Turn trace on for all controllers
				<SOP> 0x0000 ZB(0x01) 0x00 ZF(0x4031) <FF> <CC> <EOP>
			*/
			string Msg = "$000001004003100*";
			// Broadcast, so every controller receiving on port 1235 is switched, whatever row is
			// selected.
			Send(Msg);
		}

		private void mnuAllTraceOff_Click(object sender, System.EventArgs e)
		{
			if (!DoChallange())
			{
				return;
			}

			/*
				Turn trace off for all controllers
				<SOP> 0x0000 ZB(0x01) 0x00 ZF(0x4030) <FF> <CC> <EOP>
			*/
			string Msg = "$000001004003000*";
			Send(Msg);
		}
		private void mnuTraceOn_Click(object sender, System.EventArgs e)
		{
			if (!DoChallange())
			{
				return;
			}
			string	Msg;

			// Convert.ToInt32 throws on an empty or non-numeric ID box, and that exception is not
			// handled here, so a row must be loaded first.
			int panelID = System.Convert.ToInt32(txtPanelID.Text);
			/*
				Turn trace on for controllerid
				<SOP> ZB(0x01) 0x00 ZF(0x4031) <FF> <CC> <EOP>
			*/
			Msg = "$" + panelID.ToString("000") + "001004003100*";
			// The ID is padded to three digits in place of the leading "000" of the broadcast
			// form, e.g. ID 7 gives "$007001004003100*". The message goes only to the panel's IP.
			Send(Msg, this.MakeIP());
		}

		
		private void mnuTraceOff_Click(object sender, System.EventArgs e)
		{
			if (!DoChallange())
			{
				return;
			}
			
			string	Msg;

			int	panelID = System.Convert.ToInt32(txtPanelID.Text);

			/*
				Turn trace off for panelID
				<SOP> ZB(0x01) 0x00 ZF(0x4030) <FF> <CC> <EOP>
			*/

			Msg = "$" + panelID.ToString("000") + "001004003000*";
			Send(Msg, this.MakeIP());
		}

		private void mnuStatus_Click(object sender, System.EventArgs e)
		{
			// Menu items reuse the button handlers, so both paths share the MAC check.
			cmdStatus.PerformClick();
		}

		private void mnuLoopA_Click(object sender, System.EventArgs e)
		{
			cmdLoopA.PerformClick();
		}

		private void mnuLoopB_Click(object sender, System.EventArgs e)
		{
			cmdLoopB.PerformClick();
		}

		private void mnuOff_Click(object sender, System.EventArgs e)
		{
			cmdOff.PerformClick();
		}

		private void mnuModeRun_Click(object sender, System.EventArgs e)
		{
			string	Msg;

			int	panelID = System.Convert.ToInt32(txtPanelID.Text);

			/*
				Set mode to run for panelID
				<SOP> ZB(0x01) 0x00 ZF(0x4011) <FF> <CC> <EOP>
			*/

			Msg = "$" + panelID.ToString("000") + "001004001100*";
			// Same three-digit ID layout as the trace commands, e.g. ID 7 sends
			// "$007001004001100*" for run.
			Send(Msg,this.MakeIP());
		}
		
		private void mnuModeStop_Click(object sender, System.EventArgs e)
		{
			string	Msg;

			int	panelID = System.Convert.ToInt32(txtPanelID.Text);

			/*
				Set mode to stop for panelID
				<SOP> ZB(0x01) 0x00 ZF(0x4010) <FF> <CC> <EOP>
			*/
			Msg = "$" + panelID.ToString("000") + "001004001000*";
			Send(Msg,this.MakeIP());
		}

		private void mnuUDPTraceOn_Click(object sender, System.EventArgs e)
		{
			// Forwards to the toolbar trace items, so the row menu and the toolbar send identical
			// messages.
			this.mnuTraceOn.PerformClick();
		}

		private void mnuUDPTraceOff_Click(object sender, System.EventArgs e)
		{
			this.mnuTraceOff.PerformClick();
		}

		#endregion

		#region Networking
		private void Listen()
		{
			// Captures the socket once, so a later StartListener that replaces the field does not
			// redirect this thread. Closing that old socket ends it instead.
			UdpClient client = listener;
			try
			{
				// Leaves only through an exception: the 4-second receive timeout, a closed socket,
				// or a parse error in a reply. Listening therefore lasts until replies stop for 4
				// seconds.
				while(true)
				{
					Receive(client);
				}
			}
	
			catch (Exception ex)
			{ 
				try
				{
			        System.Console.WriteLine(ex.ToString());
			        // Releases port 1235 so the next search can bind it again.
			        client.Close();
		        }
		        catch(Exception)
		        {
					return;
		        }
			}
		}

		private void Receive(UdpClient listener)
		{
			IPEndPoint	sender  = new IPEndPoint(IPAddress.Any, 0);

			// Receive throws a SocketException after 4000 ms without a datagram, which ends
			// Listen's loop.
			listener.Client.ReceiveTimeout = 4000;
			byte[]	data = listener.Receive(ref sender);
			
			System.Console.WriteLine("Start");

			string s = Encoding.ASCII.GetString(data, 0, data.Length);
			System.Console.WriteLine("Received {0} bytes, s = '{1}', s.Length = {2}", data.Length, s, s.Length);
			System.Console.WriteLine("End");

			// check that reply is a WAY reply
			if (s.Substring(4,3) == "502"  && s.Length > 42)
			{
				// Characters 4 to 6 must read "502" and the text must exceed 42 characters. A
				// search request such as "$00050200400FF00*" also has "502" there but is only 17
				// characters long, so the length test rejects it. A datagram under 7 characters
				// makes Substring throw and ends the listen thread.
				ParseWhoAreYou(s);
			}
		}

		private static void Send(string message)
		{
			// Uses a new client for each message and closes it after sending, so nothing is shared
			// with the listener socket.
			UdpClient myUdpClient = new UdpClient();
			IPEndPoint	m_GroupEP = new IPEndPoint(GroupAddress, GroupPort);

			try
			{
				System.Console.WriteLine("Sending datagram : {0}", message);
				byte[] sendBytes = Encoding.ASCII.GetBytes(message);

				myUdpClient.Send(sendBytes, sendBytes.Length, m_GroupEP);
				myUdpClient.Close();
			}

			catch (Exception e)
			{
				System.Console.WriteLine(e.ToString());
			}
		}

		private static void Send(string message, string sIPAddress)
		{
			UdpClient	myUdpClient = new UdpClient();
			// IPAddress.Parse runs before the try, so a malformed address string throws to the
			// caller instead of being logged.
			IPEndPoint	m_GroupEP = new IPEndPoint(IPAddress.Parse(sIPAddress), GroupPort);

			try
			{
				System.Console.WriteLine("Sending datagram : {0}", message);
				byte[] sendBytes = Encoding.ASCII.GetBytes(message);

				myUdpClient.Send(sendBytes, sendBytes.Length, m_GroupEP);
				myUdpClient.Close();
			}

			catch (Exception e)
			{
				System.Console.WriteLine(e.ToString());
			}
		}

		/// <summary>
		/// Reads a reply at fixed offsets while position moves past each field. The layout is: MAC
		/// at 12, IP at 24, mask at 32, port at 40, ID at 44, type at 48, description at 51 (30
		/// characters), then location, site code, loop A and loop B (10 each). These are followed
		/// by the Ident field at 121, status at 124, version at 126, and version-dependent fields
		/// from 130.
		/// </summary>
		private void ParseWhoAreYou(string Msg)
		{
			// Replaced by the numeric ID parsed further down, so only that value reaches the list.
			string		PanelID		= Msg.Substring(1, 3);
			string		MacAddress	= Msg.Substring(12, 12);
			string		IpAddress;
			string		Mask;
			string		Port;
			string		Description;
			string		Location;
			string		SiteCode;
			string		Type;
			string		LoopA_Descr;
			string		LoopB_Descr;
			string		UDP_Destination1 = "000.000.000.000";
			string		UDP_Destination2 = "000.000.000.000";
			
			int			Ident;
			int			Status;
			int			version;
			int			Level	= 0;
			int			UDP		= 0;
			byte		Delay	= 50;
			byte		NVDelay	= 10;

			int			e;
			int			f;
			int			p;
			int			m;
			int			position = 0;

			// IP Address
			position	= 24;
			f			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
			position	+= 2;
			p			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
			position	+= 2;
			e			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
			position	+= 2;
			m			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
			position	+= 2;
			IpAddress	= f.ToString("000") + "." + p.ToString("000") + "." + e.ToString("000") + "." + m.ToString("000");

			// Mask												
			f			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
			position	+= 2;
			p			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
			position	+= 2;
			e			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
			position	+= 2;
			m			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
			position	+= 2;
			Mask		= f.ToString("000") + "." + p.ToString("000") + "." + e.ToString("000") + "." + m.ToString("000");

			// Portnumber
			int	iParam1 = (Int32.Parse(Msg.Substring(position + 2, 2) + Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber));
			// The low byte comes first: the text "E903" is reordered to "03E9", which is 1001.
			// UpdateDetails writes the port the same way.
			Port		= iParam1.ToString();
			position 	+= 4;

			// ID
			int	iParam2 = (Int32.Parse(Msg.Substring(position + 2, 2) + Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber));
			// Uses the same low-byte-first order as the port, e.g. "0C00" gives ID 12.
			PanelID		= iParam2.ToString();
			position 	+= 4;

			// Type
			Type		= Msg.Substring(position, 3);
			position	+= 3;

			// Description
			Description	= Msg.Substring(position, 30);
			position	+= 30;

			// Location
			try
			{
				// From here each field is wrapped, so a reply that ends early gets a default
				// (empty, "Loop A", "Loop B" or 0) while position still advances. The description
				// just before is not wrapped, so a reply shorter than 81 characters throws and
				// ends the listen thread.
				Location	= Msg.Substring(position, 10);
			}
			catch
			{
				Location	= string.Empty;
			}
			position	+= 10;

			// SiteCode
			try
			{
				SiteCode	= Msg.Substring(position, 10);
			}
			catch
			{
				SiteCode	= string.Empty;
			}
			position	+= 10;

			// LoopA
			try
			{
				LoopA_Descr	= Msg.Substring(position, 10);
			}
			catch
			{
				LoopA_Descr	= "Loop A";
			}
			position	+= 10;

			// LoopB
			try
			{
				LoopB_Descr	= Msg.Substring(position, 10);
			}
			catch
			{
				LoopB_Descr	= "Loop B";
			}
			position	+= 10;

			// Trace
			try
			{
				// Parsed as decimal, not hex. Any value above zero colours the row red further
				// down.
				Ident	= Int32.Parse(Msg.Substring(position, 3));
			}
			catch
			{
				Ident	= 0;
			}
			position	+= 3;

			// Status
			try
			{
				Status	= System.Int32.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
			}
			catch
			{
				Status	= 0;
			}
			position	+= 2;

			// Version
			try
			{
				// Four decimal digits. The fields after this point are read only when the version
				// reaches each threshold below.
				version	= Int32.Parse(Msg.Substring(position, 4));
			}
			catch
			{
				version	= 0;
			}
			position	+= 4;

			try
			{
				// Below 2043 none of the later fields is read, and their defaults stay: level 0,
				// UDP 0, zero destinations, delay 50 and NV delay 10.
				if (version < 2043)
				{
					Level			= 0;
				}
				else
				{
					// Level
					Level			= System.Int32.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
					
					// NV_LIGHT_LEVEL is *1.1818 of light level. Force to max
					Level -= 20;
					// The list shows the raw value minus 20, capped at nudLevel's maximum of 234,
					// e.g. raw 0x64 (100) shows 80. Raw 0 gives -20, nudLevel's minimum, and
					// UpdateDetails adds the 20 back.
					if (Level > 234)
					{
						Level = 234;
					}
					position		+= 2;

					UDP				= Int32.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
					position		+= 2;

					// These fields are positional: destination 1 and the delay take characters 134
					// to 143, and destination 2 and the NV delay take 144 to 153.
					if (version >= 2698)
					{
						// Update destination IP
						f			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
						position	+= 2;
						p			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
						position	+= 2;
						e			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
						position	+= 2;
						m			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
						position	+= 2;

						UDP_Destination1	= f.ToString("000") + "." + p.ToString("000") + "." + e.ToString("000") + "." + m.ToString("000");
						// Delay
						Delay			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
						
						position		+= 2;
					}

					if (version >= 2700)
					{
						// Item 2
						f			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
						position	+= 2;
						p			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
						position	+= 2;
						e			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
						position	+= 2;
						m			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
						position	+= 2;

						UDP_Destination2	= f.ToString("000") + "." + p.ToString("000") + "." + e.ToString("000") + "." + m.ToString("000");

						// Item 2
						NVDelay			= byte.Parse(Msg.Substring(position, 2), System.Globalization.NumberStyles.HexNumber);
						
						position		+= 2;
					}
				}
			}
			catch
			{
				// A failure here resets only the level. UDP, destinations and delays keep whatever
				// was parsed before the failure.
				Level	= 0;
			}

			System.Console.WriteLine( PanelID );
			System.Console.WriteLine( MacAddress.ToUpper() );
			System.Console.WriteLine( IpAddress.ToUpper() );
			System.Console.WriteLine( Mask.ToUpper() );
			System.Console.WriteLine( Type );
			System.Console.WriteLine( Description );

			// The list shows this fixed model name for every row. The parsed type only reaches the
			// console.
			Type = "BM2660-DALI";

			ListViewItem	itmX = new ListViewItem(Type, int.Parse(MacAddress.Substring(4), System.Globalization.NumberStyles.HexNumber)); //5th character onwards
			itmX.Tag = MacAddress;

			// Each Add below fills the next column, so the sequence must match the VIEW_
			// constants.
			itmX.SubItems.Add(version.ToString());
			// Mode
			if ((Status & 2) == 2)
			{
				// Status bit 2 is the run flag and bit 4 the trace flag. PrimeDetails reads the
				// same bits and UpdateDetails writes them.
				itmX.SubItems.Add("Run");
			}
			else
			{
				itmX.SubItems.Add("Stop");
			}

			itmX.SubItems.Add(MacAddress.ToUpper());
			itmX.SubItems.Add(IpAddress);
			itmX.SubItems.Add(Mask);
			itmX.SubItems.Add(Port);

			itmX.SubItems.Add(SiteCode.Trim());
			itmX.SubItems.Add(PanelID.Trim());
			itmX.SubItems.Add(Description.Trim());
			itmX.SubItems.Add(Location.Trim());
			itmX.SubItems.Add(Level.ToString());
			itmX.SubItems.Add(LoopA_Descr.Trim());
			itmX.SubItems.Add(LoopB_Descr.Trim());
			// Trace
			if ((Status & 4) == 4)
			{
				itmX.SubItems.Add("ON");
			}
			else
			{
				itmX.SubItems.Add("OFF");
			}

			// Stored as two hex digits so PrimeDetails can parse it back with HexNumber.
			itmX.SubItems.Add(Status.ToString("X2"));			// Hex status byte

			if (Ident > 0)
			{
				// A controller is in alarm. Show this by making text in list view red.
				itmX.ForeColor = Color.Red;
			}

			itmX.SubItems.Add(UDP_Destination1.Trim());
			itmX.SubItems.Add(UDP.ToString("X2"));

			if (Delay < 15)
			{
				// The delay column never shows less than 15, e.g. a raw 5 is shown as "0F". A raw
				// 50 is shown as "32".
				Delay = 15;
			}
			itmX.SubItems.Add(Delay.ToString("X2"));
			itmX.SubItems.Add(UDP_Destination2.Trim());
			itmX.SubItems.Add(NVDelay.ToString("X2"));

			AddToListview(itmX);

		}

		private delegate void AddToListviewDelegate(ListViewItem item);
		private void AddToListview(ListViewItem itmX)
		{
			// ParseWhoAreYou runs on the listen thread, so the add is passed to the UI thread with
			// a blocking Invoke, which calls this method again there.
			if (lvModules.InvokeRequired) 
			{
				lvModules.Invoke( new AddToListviewDelegate(this.AddToListview), new object[] {itmX});
				return;
			}

			lvModules.Items.Add(itmX);
			lvModules.Refresh();
		}

		#endregion
		#region User Interface
		private void ClearDetails()
		{
			txtType.Clear();
			txtMAC.Clear();
			txtIP1.Clear();
			txtIP2.Clear();
			txtIP3.Clear();
			txtIP4.Clear();

			txtMask1.Clear();
			txtMask2.Clear();
			txtMask3.Clear();
			txtMask4.Clear();

			txtGateway1.Clear();
			txtGateway2.Clear();
			txtGateway3.Clear();
			txtGateway4.Clear();

			txtDataAddress1.Clear();
			txtDataAddress2.Clear();
			txtDataAddress3.Clear();
			txtDataAddress4.Clear();

			txtPort.Clear();
			txtSiteCode.Clear();
			txtPanelID.Clear();
			txtDescription.Clear();
			txtLocation.Clear();
			// Zero lies inside nudLevel's range of -20 to 234.
			nudLevel.Value = 0;
			txtLoopA.Clear();
			txtLoopB.Clear();

			optStop.Checked = false;
			optRun.Checked = false;

			// -1 leaves no trace entry selected.
			cboTrace.SelectedIndex = -1;
		}

		private void PrimeDetails()
		{
			try
			{
				// Copies the focused row into the edit panel. Any failure, such as no focused row
				// or a short cell, is swallowed and leaves the boxes filled so far, and
				// _SelectedIP then keeps its old value.
				txtType.Text = lvModules.FocusedItem.SubItems[VIEW_MODEL].Text;
				txtMAC.Text = lvModules.FocusedItem.SubItems[VIEW_MAC].Text;
				// Setting these boxes fires txtIP1_TextChanged, which accepts "001" because it
				// parses to 1.
				txtIP1.Text = lvModules.FocusedItem.SubItems[VIEW_IP].Text.Substring(0, 3);
				txtIP2.Text = lvModules.FocusedItem.SubItems[VIEW_IP].Text.Substring(4, 3);
				txtIP3.Text = lvModules.FocusedItem.SubItems[VIEW_IP].Text.Substring(8, 3);
				txtIP4.Text = lvModules.FocusedItem.SubItems[VIEW_IP].Text.Substring(12, 3);

				txtMask1.Text = lvModules.FocusedItem.SubItems[VIEW_MASK].Text.Substring(0, 3);
				txtMask2.Text = lvModules.FocusedItem.SubItems[VIEW_MASK].Text.Substring(4, 3);
				txtMask3.Text = lvModules.FocusedItem.SubItems[VIEW_MASK].Text.Substring(8, 3);
				txtMask4.Text = lvModules.FocusedItem.SubItems[VIEW_MASK].Text.Substring(12, 3);

				txtPort.Text = lvModules.FocusedItem.SubItems[VIEW_PORT].Text;
				txtSiteCode.Text = lvModules.FocusedItem.SubItems[VIEW_SITECODE].Text;
				txtPanelID.Text = lvModules.FocusedItem.SubItems[VIEW_PANEL].Text;
				txtDescription.Text = lvModules.FocusedItem.SubItems[VIEW_DESCRIPTION].Text;
				txtLocation.Text = lvModules.FocusedItem.SubItems[VIEW_LOCATION].Text;
				// The level cell already has the 20 removed, so it maps straight to nudLevel.
				nudLevel.Value = System.Convert.ToInt16(lvModules.FocusedItem.SubItems[VIEW_LEVEL].Text);
				txtLoopA.Text = lvModules.FocusedItem.SubItems[VIEW_LOOPA].Text;
				txtLoopB.Text = lvModules.FocusedItem.SubItems[VIEW_LOOPB].Text;
				
				byte status = byte.Parse(lvModules.FocusedItem.SubItems[VIEW_STATUS].Text, System.Globalization.NumberStyles.HexNumber);

				if ((status & 2) == 2)
				{
					optRun.Checked = true;
				}
				else
				{
					optStop.Checked = true;
				}
				
				if ((status & 4) == 4)
				{
					cboTrace.SelectedIndex = 1;
				}
				else
				{
					cboTrace.SelectedIndex = 0;
				}

				txtGateway1.Text = lvModules.FocusedItem.SubItems[VIEW_GATEWAY].Text.Substring(0, 3);
				txtGateway2.Text = lvModules.FocusedItem.SubItems[VIEW_GATEWAY].Text.Substring(4, 3);
				txtGateway3.Text = lvModules.FocusedItem.SubItems[VIEW_GATEWAY].Text.Substring(8, 3);
				txtGateway4.Text = lvModules.FocusedItem.SubItems[VIEW_GATEWAY].Text.Substring(12, 3);

				// Reuses status for the UDP byte. Bit 1 picks the cboUDP entry, bit 2 the profile
				// refresh and bit 4 the sensor refresh, matching how UpdateDetails builds
				// profileCalled.
				status = byte.Parse(lvModules.FocusedItem.SubItems[VIEW_UDP].Text, System.Globalization.NumberStyles.HexNumber);
				byte	Delay;
				byte	NVDelay;

				byte	UDPDestinationType	= (byte)(status & 0x1);

				if (UDPDestinationType >= 0 && UDPDestinationType < cboTrace.Items.Count)
				{
					cboUDP.SelectedIndex = UDPDestinationType;
				}

				if ((status & 2) == 2)
				{
					chkProfileStart.Checked = true;
				}
				else
				{
					chkProfileStart.Checked = false;
				}

				if ((status & 4) == 4)
				{
					chkNVRefresh.Checked = true;
				}
				else
				{
					chkNVRefresh.Checked = false;
				}

				Delay			= byte.Parse(lvModules.FocusedItem.SubItems[VIEW_DELAY].Text, System.Globalization.NumberStyles.HexNumber);
				// Values under 10 fall below numDelay's minimum of 10, so 50 is used instead.
				if (Delay >= 10)
				{
					numDelay.Value = Delay;
				}
				else
				{
					numDelay.Value = 50;
				}

				txtDataAddress1.Text = lvModules.FocusedItem.SubItems[VIEW_DATA_TARGET].Text.Substring(0, 3);
				txtDataAddress2.Text = lvModules.FocusedItem.SubItems[VIEW_DATA_TARGET].Text.Substring(4, 3);
				txtDataAddress3.Text = lvModules.FocusedItem.SubItems[VIEW_DATA_TARGET].Text.Substring(8, 3);
				txtDataAddress4.Text = lvModules.FocusedItem.SubItems[VIEW_DATA_TARGET].Text.Substring(12, 3);

				NVDelay			= byte.Parse(lvModules.FocusedItem.SubItems[VIEW_NVDELAY].Text, System.Globalization.NumberStyles.HexNumber);

				// numNVDelay accepts 10 to 255. A value outside that range throws into the outer
				// catch before _SelectedIP is set.
				numNVDelay.Value		= NVDelay;

				// Set last, so it changes only when every field above has loaded.
				_SelectedIP = this.MakeIP();
			}
			catch
			{
			}
		}

		private void UpdateDetails()
		{
			// Builds the configuration message from the panel and sends it by broadcast or to
			// _SelectedIP. A parse failure, e.g. an empty IP or gateway box, beeps and sends
			// nothing. An empty ID box returns without a sound.
			Settings	applicationSettings = new Settings();
			string		Cmd;
			string		Msg;
			byte		status;
			byte		Delay;
			byte		NVDelay;

			int			level;

			int			UDPDestinationType = cboUDP.SelectedIndex;
			int			profileCalled;

			// profileCalled packs bit 1 for "DMS ON", bit 2 for profile refresh and bit 4 for
			// sensor refresh. For example, "DMS ON" with both boxes checked gives 7, sent as "07".
			if (UDPDestinationType == 1)
			{
				profileCalled = 1;
			}
			else
			{
				profileCalled = 0;
			}

			if (chkProfileStart.Checked)
			{
				profileCalled |= 2;
			}

			if (chkNVRefresh.Checked)
			{
				profileCalled |= 4;
			}

			// Both controls are limited to 10 to 255, so the byte casts keep the value.
			Delay		= (byte)numDelay.Value;
			NVDelay		= (byte)numNVDelay.Value;

			try
			{
				// Adds back the 20 removed in ParseWhoAreYou, e.g. a shown level of 80 sends 100
				// (0x64).
				level = System.Convert.ToInt16(nudLevel.Value + 20);	// LS command value. Keep as is for analogue command

				if (txtPanelID.Text.Length > 0)
				{
					int			panelID		= int.Parse(txtPanelID.Text);
					// txtPort must still parse, even though port is replaced by 1001 below; a
					// failure beeps.
					int			port		= int.Parse(txtPort.Text);

					if (optStop.Checked == true)
					{
						status = 0;
					}
					else
					{
						status = 2;
					}

					if (cboTrace.SelectedIndex == 1)
					{
						status |= 4;
					}

					// Written low byte first, 1001 (0x03E9) becomes "E903", the order
					// ParseWhoAreYou reads.
					port = 1001;		// Enforce fixed port

					// Field order and widths mirror the reply layout from the MAC onward. With a
					// 12-digit MAC the payload is 132 characters. Text is padded with spaces but
					// never cut, so the fixed widths depend on each box's MaxLength: 30 for the
					// description and 10 for the other four. status uses decimal "00", which gives
					// the same digits as hex for 0, 2, 4 and 6.
					Msg			= txtMAC.Text 
								+ byte.Parse(txtIP1.Text).ToString("X2") 
								+ byte.Parse(txtIP2.Text).ToString("X2") 
								+ byte.Parse(txtIP3.Text).ToString("X2") 
								+ byte.Parse(txtIP4.Text).ToString("X2") 

								+ byte.Parse(txtMask1.Text).ToString("X2") 
								+ byte.Parse(txtMask2.Text).ToString("X2") 
								+ byte.Parse(txtMask3.Text).ToString("X2") 
								+ byte.Parse(txtMask4.Text).ToString("X2") 

								+ port.ToString("X4").Substring(2,2)
								+ port.ToString("X4").Substring(0,2)
			
								+ panelID.ToString("X4").Substring(2,2) 
								+ panelID.ToString("X4").Substring(0,2)
			
								+ txtDescription.Text.PadRight(30, ' ')
								+ txtLocation.Text.PadRight(10, ' ')
								+ txtSiteCode.Text.PadRight(10, ' ')	
								+ txtLoopA.Text.PadRight(10, ' ')
								+ txtLoopB.Text.PadRight(10, ' ')
			
								+ status.ToString("00")
								+ level.ToString("X2")		// For analogue DMS ON command, as is
								+ profileCalled.ToString("X2")

								+ byte.Parse(txtGateway1.Text).ToString("X2") 
								+ byte.Parse(txtGateway2.Text).ToString("X2") 
								+ byte.Parse(txtGateway3.Text).ToString("X2") 
								+ byte.Parse(txtGateway4.Text).ToString("X2") 

								+ Delay.ToString("X2") 

								+ byte.Parse(txtDataAddress1.Text).ToString("X2") 
								+ byte.Parse(txtDataAddress2.Text).ToString("X2") 
								+ byte.Parse(txtDataAddress3.Text).ToString("X2") 
								+ byte.Parse(txtDataAddress4.Text).ToString("X2") 

								+ NVDelay.ToString("X2");		
			
			
						// The payload length is written as three decimal digits, e.g. 132 gives
						// "0501132" ahead of the payload.
						Cmd = "0501"			// 5
							+ Msg.Length.ToString("000")
							+ Msg;
			
						Msg = "$" + "00"
							+ Cmd			// Complete message!
							+ "00"		
							+ "*";

					// A broadcast reaches every controller on port 1235. The unicast path uses the
					// address saved when the row was loaded, not the IP boxes as edited.
					if (chkBroadcastUpdate.Checked)
					{
						Send(Msg);
					}
					else
					{
						Send(Msg, _SelectedIP);
					}

				}
			}
			catch (Exception)
			{
				System.Console.Beep();
			}
		}

		private string MakeIP()
		{
			string	ip;
			string	ip1;
			string	ip2;
			string	ip3;
			string	ip4;

			char[] pad0 = {'0'};

			ip1 = this.txtIP1.Text.TrimStart(pad0);
			ip2 = this.txtIP2.Text.TrimStart(pad0);
			ip3 = this.txtIP3.Text.TrimStart(pad0);
			ip4 = this.txtIP4.Text.TrimStart(pad0);

			if (ip1.Length == 0) ip1 = "0";
			if (ip2.Length == 0) ip2 = "0";
			if (ip3.Length == 0) ip3 = "0";
			if (ip4.Length == 0) ip4 = "0";

			ip = ip1 + "." + ip2 + "." + ip3 + "." + ip4;
			return(ip);
		}
		private void Launch(string AppName)
		{
			try
			{
				System.Diagnostics.Process.Start(AppName);
			}
			catch
			{
				MessageBox.Show( this, "Unable to open '" + AppName + "'.", "Start Application", MessageBoxButtons.OK, MessageBoxIcon.Warning );
			}
		}
		
		private void LaunchDALI(string DbName)
		{
			string App;

			Settings	applicationSettings = new Settings();

			App = applicationSettings.DCBMMonitor;

			try
			{
				// The name is quoted, with any embedded quotes removed, so a description with
				// spaces reaches the program as one argument.
				System.Diagnostics.Process.Start(App, "\"" + DbName.Replace("\"", string.Empty) + "\"");
			}
			catch
			{
				MessageBox.Show( this, "Unable to open '" + App + "'.", "Start Application", MessageBoxButtons.OK, MessageBoxIcon.Warning );
			}
		}
		private void OpenUrl()
		{
			try
			{
				string	ip;
				
				byte	ip1 = System.Convert.ToByte(this.lvModules.FocusedItem.SubItems[VIEW_IP].Text.Substring(0, 3));
				byte	ip2 = System.Convert.ToByte(this.lvModules.FocusedItem.SubItems[VIEW_IP].Text.Substring(4, 3));
				byte	ip3 = System.Convert.ToByte(this.lvModules.FocusedItem.SubItems[VIEW_IP].Text.Substring(8, 3));
				byte	ip4 = System.Convert.ToByte(this.lvModules.FocusedItem.SubItems[VIEW_IP].Text.Substring(12, 3));

				ip =	"http://" + ip1.ToString("0")
					+	"." + ip2.ToString("0")
					+	"." + ip3.ToString("0")
					+	"." + ip4.ToString("0");
				System.Diagnostics.Process.Start(ip);
			}
			catch
			{
			}
		}
		private void OpenFTP()
		{
			try
			{
				string	ip;
				
				byte	ip1 = System.Convert.ToByte(this.lvModules.FocusedItem.SubItems[VIEW_IP].Text.Substring(0, 3));
				byte	ip2 = System.Convert.ToByte(this.lvModules.FocusedItem.SubItems[VIEW_IP].Text.Substring(4, 3));
				byte	ip3 = System.Convert.ToByte(this.lvModules.FocusedItem.SubItems[VIEW_IP].Text.Substring(8, 3));
				byte	ip4 = System.Convert.ToByte(this.lvModules.FocusedItem.SubItems[VIEW_IP].Text.Substring(12, 3));

				ip =	"ftp://" + ip1.ToString("0")
					+	"." + ip2.ToString("0")
					+	"." + ip3.ToString("0")
					+	"." + ip4.ToString("0");

				// Appends the storage path to the FTP address before handing the whole string to
				// Process.Start.
				ip	+= " /Flash%20Storage/";
				System.Diagnostics.Process.Start(ip);
			}
			catch
			{
			}

		}

		static uint IPAddressToLongBackwards(uint IPAddr)
		{   
			uint rval;          
			System.Net.IPAddress myIP = new System.Net.IPAddress(IPAddr);
			Byte[] byteIP = myIP.GetAddressBytes();

			// Convert IP byte array to an unsigned long in reverse order
			rval = (uint)byteIP[0] << 24;
			rval += (uint)byteIP[1] << 16;
			rval += (uint)byteIP[2] <<  8;
			rval += (uint)byteIP[3];

			return rval;
		}  
		private void TogglePanel()
		{
			// In both branches the list gets the client height below its top, minus the panel's
			// height when the panel is shown.
			pnlController.Visible = !pnlController.Visible;
			if (pnlController.Visible == false)
			{
				lvModules.Height = this.ClientSize.Height - lvModules.Top;
			}
			else
			{
				lvModules.Height = this.ClientSize.Height - lvModules.Top - pnlController.Height;
			}
			// Keeps the menu check and the toolbar Edit button in step with the panel.
			mnuSettings.Checked = pnlController.Visible;
			tbbMaintenance.Pushed = pnlController.Visible;
		}

		private void mnuSettings_Click(object sender, System.EventArgs e)
		{
			TogglePanel();
		}

		private void mnuController_Popup(object sender, System.EventArgs e)
		{
		
		}

		private void mnuSearch_Popup(object sender, System.EventArgs e)
		{
		
		}

		private void DisplayHelp()
		{
			// Looks for the help file in the folder the executable started from.
			string	HelpFileFQN = Application.StartupPath + "\\DCBMMANAGER HELP.HLP";
			try
			{
				Help.ShowHelp(this, HelpFileFQN);
			}
			catch(Exception)
			{
				MessageBox.Show("Cannot load the help file: " + HelpFileFQN);
			}
 
		}

		private void txtPanelID_TextChanged(object sender, System.EventArgs e)
		{
			string	value = string.Empty;
			int	panelId = 0;
			bool ok = false;

			// Accepts IDs 1 to 999. Invalid text loses its last character, and the assignment
			// raises TextChanged again, so trimming repeats until the text is valid. For example,
			// "1000" becomes "100", while "0" or "abc" end empty.
			TextBoxBase tb = (TextBoxBase)sender;

			try
			{
				value = tb.Text;
				panelId = int.Parse(value);
				if (panelId > 0 && panelId < 1000)
				{
					ok = true;
				}
			}
			catch(Exception)
			{
				ok = false;
			}
			if (ok == false)
			{
				if (value.Length < 2)
				{
					tb.Text = string.Empty;
				}
				else
				{
					tb.Text = value.Substring(0, value.Length - 1);
				}
				tb.SelectionStart = tb.Text.Length;
			}
			System.Console.WriteLine("Key = " + value);
		}

		private void txtIP1_TextChanged(object sender, System.EventArgs e)
		{
			string	value = string.Empty;
			int	value1 = 0;
			// Uses the same trimming scheme for octets 0 to 255, e.g. "256" becomes "25". It is
			// wired to the IP, mask and gateway boxes only.
			TextBoxBase tb = (TextBoxBase)sender;
			bool ok = false;

			try
			{
				value	= tb.Text;
				value1	= int.Parse(value);
				if (value1 >= 0 && value1 <= 255)
				{
					ok = true;
				}
			}
			catch (Exception)
			{
				ok = false;
			}
			if (ok == false)
			{
				if (value.Length < 2)
				{
					tb.Text = string.Empty;
				}
				else
				{
					tb.Text = value.Substring(0, value.Length - 1);
				}
				tb.SelectionStart = tb.Text.Length;
			}
		}

		private void frmMain_SizeChanged(object sender, System.EventArgs e)
		{
			System.Console.WriteLine("Width " + this.Width.ToString());
			// The logo is hidden when the window is under 600 pixels wide and shown again at 600
			// or more.
			if (this.Width < 600)
			{
				this.transBox1.Visible = false;
			}
			else
			{
				if (this.transBox1.Visible == false)
				{
				this.transBox1.Visible = true;
				}
			}
		}

		private void mnuEditBMUpdate_Click(object sender, System.EventArgs e)
		{
			try
			{
				string pgm = "BMUpdate.exe";
				// Started by file name alone, so it must be found from the working folder or the
				// path. A failure is ignored.
				System.Diagnostics.Process.Start(pgm);

			}
			catch (Exception)
			{
			}
		}

		private void mnuSearchAddress_Click(object sender, System.EventArgs e)
		{
			if (!DoChallange())
			{
				return;
			}
			dlgSearchRange dlg = new dlgSearchRange();

			Settings	applicationSettings = new Settings();

			// The dialog opens on the last saved range. The settings default to base "127.0.0",
			// start 1 and end 10.
			dlg.Base = applicationSettings.SearchBase;
			dlg.Start = applicationSettings.SearchStart;
			dlg.End = applicationSettings.SearchEnd;

			if (DialogResult.OK == dlg.ShowDialog())
			{
				this.Cursor = Cursors.WaitCursor;

				string	Base	= dlg.Base;
				byte	Start	= dlg.Start;
				byte	End		= dlg.End;

				applicationSettings.SearchBase	= Base;
				applicationSettings.SearchStart	= Start;
				applicationSettings.SearchEnd	= End;
				// The range is saved before searching, so the next dialog opens with it.
				applicationSettings.Save();

				ClearDetails();
				lvModules.Items.Clear();
			
				StartListener();

				string	Msg = "$00050200400FF00*";
				string	address;

				// Sends one request per host: base "192.168.1" with 1 to 10 sends ten datagrams to
				// .1 through .10, 20 ms apart, on the UI thread. An End at or below Start sends
				// only to Start. The counter is an int, so an End of 255 still ends the loop.
				if (End > Start)
				{
					for (int i = Start; i <= End; i++)
					{
						address = Base + "." + i.ToString();
						Send(Msg, address);
						System.Threading.Thread.Sleep(20);
					}
				}
				else
				{
					address = Base + "." + Start.ToString();
					Send(Msg, address);
				}
				this.Cursor = Cursors.Default;
			}
		}

		private void chkBroadcastUpdate_Click(object sender, System.EventArgs e)
		{
			Settings	applicationSettings = new Settings();

			// Saved at once, so the constructor reads the choice back on the next start.
			applicationSettings.BroadcastSearch = chkBroadcastUpdate.Checked;
			applicationSettings.Save();
		}
		#endregion
	}
}
