/*
 * Runs a full-screen panel that shows pages described by an XML file, where each page has a
 * background image, 20 button slots and a set of hardware key bindings. Pressing a button, a
 * hidden hot zone or a key switches page, starts a program or broadcasts a UDP command. The
 * constructor loads the page set into m_PageHome, then LoadCurrentPage and SetButtons lay out the
 * fixed button controls for m_CurrentPage, and both Paint handlers draw the shrunk image and the
 * text labels. A background thread (PollButtons) stores hardware key bits in m_ButtonStatus, and
 * the 200 ms tmrButtons timer on the UI thread turns them into key actions, screen on/off and
 * watchdog refreshes; the volatile m_Exit flag lets either side stop the other. A 15 s timer
 * reloads the XML when a restart marker file appears, and image and config errors are broadcast as
 * UDP trace messages.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Diagnostics;
using System.Drawing;
using System.Windows;
using System.Threading;
using System.Windows.Forms;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Xml.Serialization;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Net.NetworkInformation;
using System.Text;
using System.Security;
using System.Security.Cryptography.X509Certificates;
using DALIMaps;

namespace DALIDocViewer
{
	public class Form1 : System.Windows.Forms.Form
	{
        /// <summary>
        /// Flag values for the PlaySound import below; they are OR-ed together, as PlayNotify does
        /// with SND_ASYNC and SND_FILENAME.
        /// </summary>
        public enum PlaySoundFlags
        {
            SND_SYNC = 0x0000,  /* play synchronously (default) */
            SND_ASYNC = 0x0001,  /* play asynchronously */
            SND_NODEFAULT = 0x0002,  /* silence (!default) if sound not found */
            SND_MEMORY = 0x0004,  /* pszSound points to a memory file */
            SND_LOOP = 0x0008,  /* loop the sound until next sndPlaySound */
            SND_NOSTOP = 0x0010,  /* don't stop any currently playing sound */
            SND_NOWAIT = 0x00002000, /* don't wait if the driver is busy */
            SND_ALIAS = 0x00010000, /* name is a registry alias */
            SND_ALIAS_ID = 0x00110000, /* alias is a predefined id */
            SND_FILENAME = 0x00020000, /* name is file name */
            SND_RESOURCE = 0x00040004  /* name is resource name or atom */
        }
        [DllImport("coredll", EntryPoint = "PlaySound")]
        public static extern bool PlaySound(string szSound, IntPtr hMod, PlaySoundFlags flags);

        /// <summary>
        /// The limited broadcast address, so SendMsg and SendTrace reach every host on the local
        /// segment without knowing any receiver's address.
        /// </summary>
        static private System.Net.IPAddress GroupAddress = System.Net.IPAddress.Parse("255.255.255.255");
        /// <summary>
        /// Destination port for button commands (SendMsg); trace lines go to TracePort instead, so
        /// listeners can separate the two streams.
        /// </summary>
        static private int GroupPort = 1235;
        static private int TracePort = 1234;
        /// <summary>
        /// Shared between the poll thread and the UI timer, hence volatile: tmrButtons sets it when
        /// the exit marker is found, and both tmrButtons and the PollButtons loop stop once they
        /// see it.
        /// </summary>
        static public volatile bool m_Exit = false;

        private System.Drawing.Image loadedImage;
        private System.Drawing.Image thumbnail;

        /// <summary>
        /// The whole page set read from the XML; every lookup goes through Pages[m_CurrentPage], so
        /// m_CurrentPage must stay a valid page index.
        /// </summary>
        private PageHome m_PageHome;
        private FileStream m_File;    // To store string variables in XML format 
 
        private string m_FileName = string.Empty;
        private string m_ConfigFile = "PageDescription.xml";
        /// <summary>
        /// Directory of the running assembly; the constructor may clear it, and it is joined with
        /// the config, image and marker file names.
        /// </summary>
        private string AppPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase);
        public Thread m_PollThread;
        /// <summary>
        /// Written by the poll thread and read by tmrButtons: 0 means no key, a single set bit (1,
        /// 2, 4 ... 64) means one key, and -1 or -2 mean the device or event could not be opened.
        /// </summary>
        private int m_ButtonStatus;
        private int m_CurrentPage;

        /// <summary>
        /// Index of the button that started the long-press timer; tmrLongDown and
        /// StillInsideButtons read it, so it is set before that timer is enabled.
        /// </summary>
        private int m_CurrentButton = 9999;
        private bool m_AutoLoad;
        private Bitmap hScreen;
        /// <summary>
        /// Vertical offset between panel coordinates and the Y values stored in the XML; mouse
        /// points get it added and labels get it subtracted.
        /// </summary>
        private int m_Offset;
        /// <summary>
        /// Printed as four hex digits in each trace line.
        /// </summary>
        private int m_Seq = 1;
        private DateTime m_LastPress;
        /// <summary>
        /// Tracks whether the display is on, so tmrButtons switches it only on a change and can use
        /// the next press just to wake the screen.
        /// </summary>
        private bool m_SceenOn;
        private string m_FileExists;
        private string m_FileRestart;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Button cmdCommand20;
        private System.Windows.Forms.Button cmdCommand19;
        private System.Windows.Forms.Button cmdCommand18;
        private System.Windows.Forms.Button cmdCommand17;
        private System.Windows.Forms.Button cmdCommand16;
        private System.Windows.Forms.Button cmdCommand15;
        private System.Windows.Forms.Button cmdCommand14;
        private System.Windows.Forms.Button cmdCommand13;
        private System.Windows.Forms.Button cmdCommand12;
        private System.Windows.Forms.Button cmdCommand11;
        private System.Windows.Forms.Button cmdCommand10;
        private System.Windows.Forms.Button cmdCommand09;
        private System.Windows.Forms.Button cmdCommand08;
        private System.Windows.Forms.Button cmdCommand07;
        private System.Windows.Forms.Button cmdCommand06;
        private System.Windows.Forms.Button cmdCommand05;
        private System.Windows.Forms.Button cmdCommand04;
        private System.Windows.Forms.Button cmdCommand03;
        private System.Windows.Forms.Button cmdCommand02;
        private System.Windows.Forms.Button cmdCommand01;
        private System.Windows.Forms.Panel panelFrame;
        private System.Windows.Forms.Timer tmrLongDown;
        private System.Windows.Forms.Timer tmrButtons;
        private System.Windows.Forms.Timer tmrRestart;
		
		#region Transport Voodoo
        /// <summary>
        /// The poll thread starts before the config loads, so key presses may be recorded before
        /// any page exists; tmrButtons swallows whatever that causes.
        /// </summary>
        public Form1()
        {
			InitializeComponent();
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
            m_SceenOn = true;
            m_PageHome = new PageHome();
            m_AutoLoad = true;
            StartPollThread();
            // When the assembly directory comes back in URI form starting with "file", it is
            // dropped so the relative file names resolve against the working directory, and the
            // window is not maximized.
            if(AppPath.Substring(0,4) == "file")
            {
                AppPath = string.Empty;
            }
            else
            {
                this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            }
            // The panel fills the form, so this is normally 0 until LoadConfigFile replaces it
            // with the XML's Offset.
            m_Offset = panelFrame.Top;
            // PageHomeLoad is not guarded here, so a missing or unreadable config file makes the
            // constructor throw.
            LoadConfigFile();
            System.Windows.Forms.Cursor.Hide();
            m_LastPress = DateTime.Now;
            try
            {
                // The native library may not be present, for example on a desktop machine; the
                // call's failure is ignored so the viewer still runs.
                AdvLibInit();
            }
            catch(Exception)
            {
            }
            // Marker files watched by tmrButtons (exit) and tmrRestart (reload); each is deleted
            // once acted on.
            m_FileExists = Path.Combine(AppPath,"ExitFile.txt");
            m_FileRestart = Path.Combine(AppPath,"RestartFile.txt");
		}
		#endregion

        protected override void Dispose(bool disposing)
        {
            if(disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: the Tag values "1" to "20" are what cmdCommandAll_Click parses into
        /// slot indexes. The buttons are added before the full-size panel so they sit above it in
        /// z-order. tmrLongDown starts disabled, while tmrButtons (200 ms) and tmrRestart (15 s)
        /// run from the start.
        /// </summary>
        private void InitializeComponent()
        {
            this.cmdCommand20 = new System.Windows.Forms.Button();
            this.cmdCommand19 = new System.Windows.Forms.Button();
            this.cmdCommand18 = new System.Windows.Forms.Button();
            this.cmdCommand17 = new System.Windows.Forms.Button();
            this.cmdCommand16 = new System.Windows.Forms.Button();
            this.cmdCommand15 = new System.Windows.Forms.Button();
            this.cmdCommand14 = new System.Windows.Forms.Button();
            this.cmdCommand13 = new System.Windows.Forms.Button();
            this.cmdCommand12 = new System.Windows.Forms.Button();
            this.cmdCommand11 = new System.Windows.Forms.Button();
            this.cmdCommand10 = new System.Windows.Forms.Button();
            this.cmdCommand09 = new System.Windows.Forms.Button();
            this.cmdCommand08 = new System.Windows.Forms.Button();
            this.cmdCommand07 = new System.Windows.Forms.Button();
            this.cmdCommand06 = new System.Windows.Forms.Button();
            this.cmdCommand05 = new System.Windows.Forms.Button();
            this.cmdCommand04 = new System.Windows.Forms.Button();
            this.cmdCommand03 = new System.Windows.Forms.Button();
            this.cmdCommand02 = new System.Windows.Forms.Button();
            this.cmdCommand01 = new System.Windows.Forms.Button();
            this.panelFrame = new System.Windows.Forms.Panel();
            this.tmrLongDown = new System.Windows.Forms.Timer();
            this.tmrButtons = new System.Windows.Forms.Timer();
            this.tmrRestart = new System.Windows.Forms.Timer();
            this.SuspendLayout();
            // 
            // cmdCommand20
            // 
            this.cmdCommand20.Location = new System.Drawing.Point(330, 386);
            this.cmdCommand20.Name = "cmdCommand20";
            this.cmdCommand20.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand20.TabIndex = 69;
            this.cmdCommand20.Tag = "20";
            this.cmdCommand20.Text = "Command10";
            this.cmdCommand20.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand20.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand20.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand19
            // 
            this.cmdCommand19.Location = new System.Drawing.Point(330, 348);
            this.cmdCommand19.Name = "cmdCommand19";
            this.cmdCommand19.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand19.TabIndex = 68;
            this.cmdCommand19.Tag = "19";
            this.cmdCommand19.Text = "Command09";
            this.cmdCommand19.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand19.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand19.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand18
            // 
            this.cmdCommand18.Location = new System.Drawing.Point(330, 308);
            this.cmdCommand18.Name = "cmdCommand18";
            this.cmdCommand18.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand18.TabIndex = 67;
            this.cmdCommand18.Tag = "18";
            this.cmdCommand18.Text = "Command08";
            this.cmdCommand18.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand18.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand18.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand17
            // 
            this.cmdCommand17.Location = new System.Drawing.Point(330, 273);
            this.cmdCommand17.Name = "cmdCommand17";
            this.cmdCommand17.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand17.TabIndex = 66;
            this.cmdCommand17.Tag = "17";
            this.cmdCommand17.Text = "Command07";
            this.cmdCommand17.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand17.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand17.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand16
            // 
            this.cmdCommand16.Location = new System.Drawing.Point(330, 233);
            this.cmdCommand16.Name = "cmdCommand16";
            this.cmdCommand16.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand16.TabIndex = 65;
            this.cmdCommand16.Tag = "16";
            this.cmdCommand16.Text = "Command06";
            this.cmdCommand16.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand16.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand16.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand15
            // 
            this.cmdCommand15.Location = new System.Drawing.Point(330, 193);
            this.cmdCommand15.Name = "cmdCommand15";
            this.cmdCommand15.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand15.TabIndex = 64;
            this.cmdCommand15.Tag = "15";
            this.cmdCommand15.Text = "Command05";
            this.cmdCommand15.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand15.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand15.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand14
            // 
            this.cmdCommand14.Location = new System.Drawing.Point(330, 158);
            this.cmdCommand14.Name = "cmdCommand14";
            this.cmdCommand14.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand14.TabIndex = 63;
            this.cmdCommand14.Tag = "14";
            this.cmdCommand14.Text = "Command04";
            this.cmdCommand14.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand14.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand14.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand13
            // 
            this.cmdCommand13.Location = new System.Drawing.Point(330, 120);
            this.cmdCommand13.Name = "cmdCommand13";
            this.cmdCommand13.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand13.TabIndex = 62;
            this.cmdCommand13.Tag = "13";
            this.cmdCommand13.Text = "Command03";
            this.cmdCommand13.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand13.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand13.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand12
            // 
            this.cmdCommand12.Location = new System.Drawing.Point(330, 80);
            this.cmdCommand12.Name = "cmdCommand12";
            this.cmdCommand12.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand12.TabIndex = 61;
            this.cmdCommand12.Tag = "12";
            this.cmdCommand12.Text = "Command02";
            this.cmdCommand12.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand12.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand12.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand11
            // 
            this.cmdCommand11.Location = new System.Drawing.Point(330, 45);
            this.cmdCommand11.Name = "cmdCommand11";
            this.cmdCommand11.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand11.TabIndex = 60;
            this.cmdCommand11.Tag = "11";
            this.cmdCommand11.Text = "Command01";
            this.cmdCommand11.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand11.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand11.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand10
            // 
            this.cmdCommand10.Location = new System.Drawing.Point(234, 386);
            this.cmdCommand10.Name = "cmdCommand10";
            this.cmdCommand10.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand10.TabIndex = 59;
            this.cmdCommand10.Tag = "10";
            this.cmdCommand10.Text = "Command10";
            this.cmdCommand10.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand10.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand10.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand09
            // 
            this.cmdCommand09.Location = new System.Drawing.Point(234, 348);
            this.cmdCommand09.Name = "cmdCommand09";
            this.cmdCommand09.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand09.TabIndex = 58;
            this.cmdCommand09.Tag = "9";
            this.cmdCommand09.Text = "Command09";
            this.cmdCommand09.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand09.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand09.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand08
            // 
            this.cmdCommand08.Location = new System.Drawing.Point(234, 308);
            this.cmdCommand08.Name = "cmdCommand08";
            this.cmdCommand08.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand08.TabIndex = 57;
            this.cmdCommand08.Tag = "8";
            this.cmdCommand08.Text = "Command08";
            this.cmdCommand08.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand08.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand08.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand07
            // 
            this.cmdCommand07.Location = new System.Drawing.Point(234, 273);
            this.cmdCommand07.Name = "cmdCommand07";
            this.cmdCommand07.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand07.TabIndex = 56;
            this.cmdCommand07.Tag = "7";
            this.cmdCommand07.Text = "Command07";
            this.cmdCommand07.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand07.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand07.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand06
            // 
            this.cmdCommand06.Location = new System.Drawing.Point(234, 233);
            this.cmdCommand06.Name = "cmdCommand06";
            this.cmdCommand06.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand06.TabIndex = 55;
            this.cmdCommand06.Tag = "6";
            this.cmdCommand06.Text = "Command06";
            this.cmdCommand06.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand06.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand06.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand05
            // 
            this.cmdCommand05.Location = new System.Drawing.Point(234, 193);
            this.cmdCommand05.Name = "cmdCommand05";
            this.cmdCommand05.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand05.TabIndex = 54;
            this.cmdCommand05.Tag = "5";
            this.cmdCommand05.Text = "Command05";
            this.cmdCommand05.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand05.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand05.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand04
            // 
            this.cmdCommand04.Location = new System.Drawing.Point(234, 158);
            this.cmdCommand04.Name = "cmdCommand04";
            this.cmdCommand04.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand04.TabIndex = 53;
            this.cmdCommand04.Tag = "4";
            this.cmdCommand04.Text = "Command04";
            this.cmdCommand04.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand04.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand04.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand03
            // 
            this.cmdCommand03.Location = new System.Drawing.Point(234, 120);
            this.cmdCommand03.Name = "cmdCommand03";
            this.cmdCommand03.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand03.TabIndex = 52;
            this.cmdCommand03.Tag = "3";
            this.cmdCommand03.Text = "Command03";
            this.cmdCommand03.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand03.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand03.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand02
            // 
            this.cmdCommand02.Location = new System.Drawing.Point(234, 80);
            this.cmdCommand02.Name = "cmdCommand02";
            this.cmdCommand02.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand02.TabIndex = 51;
            this.cmdCommand02.Tag = "2";
            this.cmdCommand02.Text = "Command02";
            this.cmdCommand02.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand02.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand02.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // cmdCommand01
            // 
            this.cmdCommand01.Location = new System.Drawing.Point(234, 45);
            this.cmdCommand01.Name = "cmdCommand01";
            this.cmdCommand01.Size = new System.Drawing.Size(75, 23);
            this.cmdCommand01.TabIndex = 50;
            this.cmdCommand01.Tag = "1";
            this.cmdCommand01.Text = "Command01";
            this.cmdCommand01.Click += new System.EventHandler(this.cmdCommandAll_Click);
            this.cmdCommand01.KeyUp += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyUp);
            this.cmdCommand01.KeyDown += new System.Windows.Forms.KeyEventHandler(this.cmdCommand01_KeyDown);
            // 
            // panelFrame
            // 
            this.panelFrame.BackColor = System.Drawing.SystemColors.Desktop;
            this.panelFrame.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelFrame.Location = new System.Drawing.Point(0, 0);
            this.panelFrame.Name = "panelFrame";
            this.panelFrame.Size = new System.Drawing.Size(801, 460);
            this.panelFrame.Paint += new System.Windows.Forms.PaintEventHandler(this.panelFrame_Paint);
            this.panelFrame.MouseMove += new System.Windows.Forms.MouseEventHandler(this.panelFrame_MouseMove);
            this.panelFrame.Click += new System.EventHandler(this.panelFrame_Click);
            this.panelFrame.MouseDown += new System.Windows.Forms.MouseEventHandler(this.panelFrame_MouseDown);
            this.panelFrame.MouseUp += new System.Windows.Forms.MouseEventHandler(this.panelFrame_MouseUp);
            // 
            // tmrLongDown
            // 
            this.tmrLongDown.Interval = 1000;
            this.tmrLongDown.Tick += new System.EventHandler(this.tmrLongDown_Tick);
            // 
            // tmrButtons
            // 
            this.tmrButtons.Enabled = true;
            this.tmrButtons.Interval = 200;
            this.tmrButtons.Tick += new System.EventHandler(this.tmrButtons_Tick);
            // 
            // tmrRestart
            // 
            this.tmrRestart.Enabled = true;
            this.tmrRestart.Interval = 15000;
            this.tmrRestart.Tick += new System.EventHandler(this.tmrRestart_Tick);
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.SystemColors.ControlLightLight;
            this.ClientSize = new System.Drawing.Size(801, 460);
            this.Controls.Add(this.cmdCommand20);
            this.Controls.Add(this.cmdCommand19);
            this.Controls.Add(this.cmdCommand18);
            this.Controls.Add(this.cmdCommand17);
            this.Controls.Add(this.cmdCommand16);
            this.Controls.Add(this.cmdCommand15);
            this.Controls.Add(this.cmdCommand14);
            this.Controls.Add(this.cmdCommand13);
            this.Controls.Add(this.cmdCommand12);
            this.Controls.Add(this.cmdCommand11);
            this.Controls.Add(this.cmdCommand10);
            this.Controls.Add(this.cmdCommand09);
            this.Controls.Add(this.cmdCommand08);
            this.Controls.Add(this.cmdCommand07);
            this.Controls.Add(this.cmdCommand06);
            this.Controls.Add(this.cmdCommand05);
            this.Controls.Add(this.cmdCommand04);
            this.Controls.Add(this.cmdCommand03);
            this.Controls.Add(this.cmdCommand02);
            this.Controls.Add(this.cmdCommand01);
            this.Controls.Add(this.panelFrame);
            this.Name = "Form1";
            this.Text = "Form1";
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.Form1_Paint);
            this.Click += new System.EventHandler(this.Form1_Click);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Native display and watchdog calls: tmrButtons refreshes the watchdog on every tick and
        /// switches the screen off and on, and the constructor calls AdvLibInit.
        /// </summary>
        [DllImport("advlib230", EntryPoint = "AdvLibSetScreenOn")]
        private static extern bool AdvLibSetScreenOn();

        [DllImport("advlib230", EntryPoint = "AdvLibSetScreenOff")]
        private static extern bool AdvLibSetScreenOff();

        [DllImport("advlib230", EntryPoint = "AdvLibInit")]
        private static extern bool AdvLibInit();

        [DllImport("advlib230", EntryPoint = "AdvLibUninit")]
        private static extern void AdvLibUninit();

        [DllImport("advlib230", EntryPoint = "AdvLibLEDControl")]
        private static extern bool AdvLibLEDControl(int number,bool status);

        [DllImport("advlib230", EntryPoint = "AdvLibWatchdogRefresh")]
        private static extern bool AdvLibWatchdogRefresh();

        [DllImport("advlib230", EntryPoint = "AdvLibWatchdogStart")]
        private static extern bool AdvLibWatchdogStart();

        /// <summary>
        /// Called once from the constructor; the thread writes m_ButtonStatus for as long as the
        /// form lives.
        /// </summary>
        private void StartPollThread()
        {
            m_PollThread =  new Thread(new ThreadStart(PollButtons));
            m_PollThread.Priority = ThreadPriority.Normal;
            // A background thread ends with the form, however the form is closed.
            m_PollThread.IsBackground = true;
            m_PollThread.Start();        }

        /// <summary>
        /// Only the page step is guarded. If it fails, m_CurrentPage is put back, but a load
        /// failure propagates to the caller.
        /// </summary>
        private void LoadConfigFile()
        {
            int nCurrent = 0;
            if(m_AutoLoad && m_ConfigFile.Length > 0)
            {
                m_PageHome = PageHomeLoad(Path.Combine(AppPath, m_ConfigFile));
                // The XML's offset replaces the panel-based value, so hit testing and label
                // drawing follow the file.
                m_Offset = m_PageHome.Offset;
                try
                {
                    nCurrent = m_CurrentPage;
                    LoadCurrentPage();
                }
                catch(Exception)
                {
                    m_CurrentPage = nCurrent;
                }
            }
        }
        #region XML Serialize Save and Load
        /// <summary>
        /// FileMode.Open throws before the try when the file does not exist, so the finally only
        /// covers deserialization errors.
        /// </summary>
        public PageHome PageHomeLoad(string fileName)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(PageHome));
            m_File = new FileStream(fileName, FileMode.Open);
            PageHome myPageHome;
            try
            {
                myPageHome = (PageHome)serializer.Deserialize(m_File);      // Read the Serialized Object with the help of Deserialize method
            }
            finally
            {
                // A file that does not deserialize is closed too, so it can be mended and reloaded.
                m_File.Close();
            }
            return myPageHome;
        }
        #endregion
        /// <summary>
        /// Updates the image, title, border, control box and all 20 button controls, but does not
        /// repaint; SetCurrentPage refreshes the panel afterwards. Any exception, such as an
        /// out-of-range page, is swallowed and leaves the form partly updated.
        /// </summary>
        private void LoadCurrentPage()
        {
            try
            {
                System.Windows.Forms.Cursor.Hide();
                if(m_PageHome.Pages[m_CurrentPage].Image.Length > 0)
                {
                    OpenImage(m_PageHome.Pages[m_CurrentPage].Image);
                }
                // A page with Titlebar false gets a borderless window; otherwise a fixed dialog
                // frame with the page caption.
                this.Text = "DALI Maps: " + m_PageHome.Pages[m_CurrentPage].Caption;
                if(m_PageHome.Pages[m_CurrentPage].Titlebar == false)
                {
                    this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
                }
                else
                {
                    this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
                }
                this.ControlBox = m_PageHome.Pages[m_CurrentPage].Control;
                // Slot indexes 0 to 19 map to cmdCommand01 to cmdCommand20, matching their Tag
                // values minus one.
                SetButtons(cmdCommand01,0);
                SetButtons(cmdCommand02,1);
                SetButtons(cmdCommand03,2);
                SetButtons(cmdCommand04,3);
                SetButtons(cmdCommand05,4);
                SetButtons(cmdCommand06,5);
                SetButtons(cmdCommand07,6);
                SetButtons(cmdCommand08,7);
                SetButtons(cmdCommand09,8);
                SetButtons(cmdCommand10,9);
                SetButtons(cmdCommand11,10);
                SetButtons(cmdCommand12,11);
                SetButtons(cmdCommand13,12);
                SetButtons(cmdCommand14,13);
                SetButtons(cmdCommand15,14);
                SetButtons(cmdCommand16,15);
                SetButtons(cmdCommand17,16);
                SetButtons(cmdCommand18,17);
                SetButtons(cmdCommand19,18);
                SetButtons(cmdCommand20,19);
            }
            catch(Exception)
            {
            }
        }
        /// <summary>
        /// Lays out one control from its XML slot. A disabled slot hides the control. Type 5 slots
        /// are text labels painted by the Paint handlers, so their controls are hidden too. Enabled
        /// slots with Visible false keep a hidden control and act only through
        /// LookForInvisibleButtons.
        /// </summary>
        private void SetButtons(System.Windows.Forms.Button ButtonPointer,int nButton)
        {
            int nWidth = ClientRectangle.Width;
            int nHeight = ClientRectangle.Height;
            int x,y;
            string sToolTip = string.Empty;
            if(m_PageHome.Pages[m_CurrentPage].Buttons[nButton].Enabled == true)
            {
                ButtonPointer.Visible = m_PageHome.Pages[m_CurrentPage].Buttons[nButton].Visible;
                if(m_PageHome.Pages[m_CurrentPage].Buttons[nButton].Type == 5)  // Mini Dynamic Label
                {
                    ButtonPointer.Enabled = false;
                    ButtonPointer.Visible = false;
                    return;
                }
                ButtonPointer.Text = sToolTip + m_PageHome.Pages[m_CurrentPage].Buttons[nButton].Caption;
                // An empty caption falls back to a numbered label; slot index 4 gives "Button5".
                if(ButtonPointer.Text.Length < 1)
                {
                    ButtonPointer.Text = "Button" + (nButton + 1).ToString();
                }
                ButtonPointer.Enabled = true;
                x = m_PageHome.Pages[m_CurrentPage].Buttons[nButton].X;
                y = m_PageHome.Pages[m_CurrentPage].Buttons[nButton].Y;
                // Only Y is clamped; a negative Y becomes 0, while X is used as given.
                if(y < 0)
                {
                    y = 0;
                }
                ButtonPointer.Location = new Point(x,y);
                ButtonPointer.Height = m_PageHome.Pages[m_CurrentPage].Buttons[nButton].Height;
                // A zero height or width in the XML means "use the designer size", 75 x 23.
                if(ButtonPointer.Height== 0)
                {
                    ButtonPointer.Height = 23;
                }
                ButtonPointer.Width = m_PageHome.Pages[m_CurrentPage].Buttons[nButton].Width;
                if(ButtonPointer.Width == 0)
                {
                    ButtonPointer.Width = 75;
                }
            }
            else
            {
                ButtonPointer.Enabled = false;
                ButtonPointer.Visible = false;
            }
        }
        /// <summary>
        /// The previous image and thumbnail are disposed first, so after a failed load both stay
        /// null and the Paint handlers draw no picture.
        /// </summary>
        private void OpenImage(String FileName)
        {
            if (loadedImage != null)
            {
                loadedImage.Dispose();
                thumbnail.Dispose();
                loadedImage = null;
                thumbnail = null;
            }
            try 
            {
                string sfName = Path.Combine(AppPath,FileName);
                StreamReader r = new StreamReader(Path.Combine(AppPath,FileName));
                hScreen = new Bitmap(r.BaseStream);
                // Copying into a new Bitmap gives an image that does not depend on the stream the
                // first bitmap was read from.
                loadedImage = new Bitmap(hScreen);
                m_FileName = FileName;
                resizePictureArea();
            }
            catch (Exception ex)
            {
                // The "08" text follows the trace header built by SendTrace and begins the message
                // part.
                SendTrace("08Invalid image: " + ex.Message);
            }
        }
        /// <summary>
        /// The thumbnail, not the full image, is what both Paint handlers draw at the top-left
        /// corner.
        /// </summary>
        void resizePictureArea()
        {
            // Fits the image inside a 240 x 320 box (width x height) using ShrinkToDimensions.
            Size newSize = ShrinkToDimensions(loadedImage.Width, loadedImage.Height, 240, 320);
            thumbnail = ResizeImage(loadedImage, new Size(newSize.Width, newSize.Height));
        }
        private Image ResizeImage(Image input, Size newSize)
        {
            Bitmap newImage = new Bitmap(newSize.Width, newSize.Height);

            using (Graphics graphics = Graphics.FromImage(newImage))
            {
                graphics.DrawImage(input, 0, 0, newSize.Width, newSize.Height);
            }

            return newImage;
        }

        /// <summary>
        /// Keeps the aspect ratio and never enlarges. Landscape or square images are checked
        /// against maxWidth only, and portrait images against maxHeight only. With a 240 x 320 box,
        /// 800 x 600 becomes 240 x 180 (600*240/800), and 300 x 600 becomes 160 x 320
        /// (300*320/600). Integer division drops fractions.
        /// </summary>
        Size ShrinkToDimensions(int originalWidth, int originalHeight, int maxWidth, int maxHeight)
        {
            int newWidth = 0;
            int newHeight = 0;

            if (originalWidth >= originalHeight)
            {
                if (originalWidth <= maxWidth)
                {
                    newWidth = originalWidth;
                    newHeight = originalHeight;
                }
                else
                {
                    newWidth = maxWidth;
                    newHeight = (originalHeight * maxWidth) / originalWidth;
                }
            }
            else
            {
                if (originalHeight <= maxHeight)
                {
                    newWidth = originalWidth;
                    newHeight = originalHeight;
                }
                else
                {
                    newWidth = (originalWidth * maxHeight) / originalHeight;
                    newHeight = maxHeight;
                }
            }
            return new Size(newWidth,newHeight);
        }

        /// <summary>
        /// Same drawing as panelFrame_Paint. The loop reads a fixed 20 slots, so every page in the
        /// XML needs at least 20 button entries.
        /// </summary>
        private void Form1_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            System.Drawing.Graphics g = e.Graphics;
            if (thumbnail != null)
            {
                g.DrawImage(thumbnail,0,0);
            }
            MimicButtons mButton;
            for(int n = 0; n < 20; n++)
            {
                mButton = m_PageHome.Pages[m_CurrentPage].Buttons[n];
                if(mButton.Type == 5)
                {
                    // Labels are drawn in panel coordinates, so the stored Y has the offset taken
                    // off again.
                    PaintAt(e.Graphics,new Point(mButton.X,mButton.Y - m_Offset),new System.Drawing.SolidBrush(System.Drawing.Color.Black),"Arial", 12,mButton.Caption);
                }
            }
        }
        /// <summary>
        /// Draws text whose top sits one font size above ptAt. With size 12 and Y = 100, drawing
        /// starts at Y = 88, so the stored Y works roughly as the text's bottom line. Empty text
        /// draws nothing.
        /// </summary>
        private void PaintAt(System.Drawing.Graphics g, Point ptAt,System.Drawing.Brush brColor, string sFont, int Size,string sText)
        {
            System.Drawing.Font Tabbie = new Font(sFont,Size,FontStyle.Regular);
            float textheight = Tabbie.Size;      // adjust this as appropriate
            ptAt.Y -= (int)textheight;
            if(sText.Length > 0)
            {
                g.DrawString(sText,Tabbie, brColor, ptAt.X, ptAt.Y);
            }
        }

        /// <summary>
        /// Clamps the requested page to 0..99, so 150 becomes 99 and -3 becomes 0. If loading
        /// throws, the previous page number is restored.
        /// </summary>
        private void SetCurrentPage(int nScreen)
        {
            int nCurrent = m_CurrentPage;
            m_CurrentPage = nScreen; 
            if(m_CurrentPage < 0)
            {
                m_CurrentPage = 0;
            }
            if(m_CurrentPage > 99)
            {
                m_CurrentPage = 99;
            }
            try
            {
                LoadCurrentPage();
                panelFrame.Refresh();
            }
            catch(Exception)
            {
                m_CurrentPage = nCurrent;
            }
        }
        /// <summary>
        /// Dispatches on the slot's Type: 1 switches page, 2 starts the companion program, 3 starts
        /// Command directly, 4 broadcasts Command; any other type does nothing. For type 1,
        /// int.Parse throws on a non-numeric Command, and that exception reaches the caller.
        /// </summary>
        private void FireButton(MimicButtons mButton,bool bRepeat)
        {
           if (mButton.Type == 1)
            {
                SetCurrentPage(int.Parse(mButton.Command));        // Switch View
            }
            if (mButton.Type == 2)
            {
                LaunchDALI(mButton.Command);            // Launch DALI
            }
            if (mButton.Type == 3)
            {
                Launch(mButton.Command);                // Launch Application
            }
           if (mButton.Type == 4)
            {
                SendMsg(mButton.Command);
            }
        }
        /// <summary>
        /// Sends Command as raw ASCII bytes with no header to GroupPort. Characters outside ASCII
        /// become '?', and send errors are ignored.
        /// </summary>
        private void SendMsg(String sCmd)
        {
            UdpClient udpClient = new UdpClient();
            IPEndPoint ipend = new IPEndPoint(GroupAddress,GroupPort);
            string sTrace = sCmd;
            try
            {
                Byte[] sendBytes = Encoding.ASCII.GetBytes(sTrace);
                udpClient.Send(sendBytes, sendBytes.Length,ipend);
                udpClient.Close();
            }
            catch
            {   }
        }
        /// <summary>
        /// Each trace line starts with a 21-character header: '#', then day, month, two-digit year,
        /// hour, minute and second as two uppercase hex digits each, then "9999", then m_Seq as
        /// four hex digits. Day 31 gives "1F", hour 14 gives "0E", and m_Seq 1 gives "0001"; the
        /// message follows directly.
        /// </summary>
        private void SendTrace(String sCmd)
        {
            UdpClient udpClient = new UdpClient();
            IPEndPoint ipend = new IPEndPoint(GroupAddress,TracePort);
            string sTrace = string.Empty;
            sTrace = "#"; 
            string sDaTa;
            DateTime dt = DateTime.Now;
            int year = dt.Year - 2000;
            sTrace =  "#" + dt.Day.ToString("X2") + dt.Month.ToString("X2") + year.ToString("X2") + dt.Hour.ToString("X2") 
            + dt.Minute.ToString("X2") + dt.Second.ToString("X2") + "9999" + m_Seq.ToString("X4");
            sTrace = sTrace + sCmd;
            sDaTa = sTrace;
            try
            {
                Byte[] sendBytes = Encoding.ASCII.GetBytes(sDaTa);
                udpClient.Send(sendBytes, sendBytes.Length,ipend);
                udpClient.Close();
            }
            catch
            {   }
        }
        /// <summary>
        /// The program is looked for in the executable's own directory, and the button's Command is
        /// passed to it as its command line. Failure is reported in a message box.
        /// </summary>
        private void LaunchDALI(string DbName)
        {
            string sDALIPath = System.IO.Path.GetDirectoryName(Application.ExecutablePath) + "\\BM2697.exe";
            try
            {
                Process.Start(sDALIPath,DbName);
            }
            catch
            {
                MessageBox.Show(this,"Unable to open '"+sDALIPath+"'.","Start Application",MessageBoxButtons.OK,MessageBoxIcon.Exclamation);
            }
        }
        /// <summary>
        /// Command is started as given; a failure shows a warning box naming it.
        /// </summary>
        private void Launch(string DbName)
        {
            try
            {
                Process.Start(DbName);
            }
            catch
            {
                MessageBox.Show(this,"Unable to open '"+DbName+"'.","Start Application",MessageBoxButtons.OK,MessageBoxIcon.Warning);
            }
        }
        /// <summary>
        /// Hit-tests hot zones, which are slots that are Enabled but not Visible, against a click
        /// point in panel coordinates. Edges are inclusive, so X = 10 and Width = 75 match X from
        /// 10 to 85. The first matching slot in array order fires. For type 4, holding starts a
        /// 1000 ms timer for repeats. Always returns true.
        /// </summary>
        private bool LookForInvisibleButtons(Point ptMouse)
        {
            bool bResult = true;
            Page myPage = m_PageHome.Pages[m_CurrentPage];
            MimicButtons aButton;
            Point pt;
            pt = new Point();
            pt.X = ptMouse.X;
            pt.Y = ptMouse.Y + m_Offset;  // Offset for title line..
            for(int n = 0;n < myPage.Buttons.Length;n++)
            {
                aButton = myPage.Buttons[n];
                if((pt.X >= aButton.X) && (pt.X <= (aButton.X + aButton.Width)))
                {
                    if((pt.Y >= aButton.Y) && (pt.Y <= (aButton.Y + aButton.Height)))
                    {
                        if(aButton.Enabled == true)
                        {
                            if(aButton.Visible == false)
                            {
                                FireButton(aButton,false);
                                if(aButton.Type == 4)
                                {
                                    tmrLongDown.Enabled = false;
                                    tmrLongDown.Interval = 1000;
                                    tmrLongDown.Enabled = true;
                                }
                                m_CurrentButton = n;
                                return true;
                            }
                        }
                    }
                }
            }
            // A press outside every hot zone cancels any repeat still running.
            tmrLongDown.Enabled = false;
            return bResult;
        }

        private void Form1_Click(object sender, System.EventArgs e)
        {
            // Assumes the click carries mouse coordinates as MouseEventArgs; other EventArgs would
            // make the cast throw.
            System.Windows.Forms.MouseEventArgs eArgs = (System.Windows.Forms.MouseEventArgs)e;
            LookForInvisibleButtons(new Point(eArgs.X,eArgs.Y));
        }

        private void panelFrame_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            System.Drawing.Graphics g = e.Graphics;
            if (thumbnail != null)
            {
                g.DrawImage(thumbnail,0,0);
            }
            MimicButtons mButton;
            for(int n = 0; n < 20; n++)
            {
                mButton = m_PageHome.Pages[m_CurrentPage].Buttons[n];
                if(mButton.Type == 5)
                {
                    PaintAt(e.Graphics,new Point(mButton.X,mButton.Y - m_Offset),new System.Drawing.SolidBrush(System.Drawing.Color.Black),"Arial", 12,mButton.Caption);
                }
            }
        }

        private void panelFrame_Click(object sender, System.EventArgs e)
        {
        }

        /// <summary>
        /// Fires on press rather than click so that a type 4 hot zone's repeat timer starts while
        /// the finger or button is still down.
        /// </summary>
        private void panelFrame_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            LookForInvisibleButtons(new Point(e.X,e.Y));
        }

        public void PlayNotify()
        {
            try
            {
                PlaySound("notify.wav", IntPtr.Zero, PlaySoundFlags.SND_ASYNC | PlaySoundFlags.SND_FILENAME);
            }
            catch(Exception)
            {
            }
        }
        /// <summary>
        /// Visible buttons fire once per click. The long-press timer is not started here, so only
        /// hot zones repeat.
        /// </summary>
        private void cmdCommandAll_Click(object sender, System.EventArgs e)
        {
            System.Windows.Forms.Button buttonPointer;
            buttonPointer = (System.Windows.Forms.Button)sender;
            // Tag "1" to "20" becomes slot index 0 to 19 through number - 1.
            int number = int.Parse(buttonPointer.Tag.ToString());
            m_CurrentButton = number-1;
            MimicButtons aButton;
            aButton = m_PageHome.Pages[m_CurrentPage].Buttons[m_CurrentButton];
            FireButton(aButton,false);
        }

        private void cmdCommand01_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            tmrLongDown.Enabled = false;
        }

        private void cmdCommand01_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
        }

        /// <summary>
        /// The first tick comes 1000 ms after the press and drops the interval to 200 ms. Holding
        /// for 2 s fires at the press, at 1.0 s, and then every 0.2 s until release.
        /// </summary>
        private void tmrLongDown_Tick(object sender, System.EventArgs e)
        {
            Page myPage = m_PageHome.Pages[m_CurrentPage];
            FireButton(myPage.Buttons[m_CurrentButton],true);
            if(tmrLongDown.Interval == 1000)
            {
                tmrLongDown.Enabled = false;
                tmrLongDown.Interval = 200;
                tmrLongDown.Enabled = true;
            }
        }

        private void panelFrame_MouseMove(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            Point ptMouse;
            ptMouse = new Point();
            ptMouse.X = e.X;
            // Converts to page coordinates before comparing with the stored button rectangle.
            ptMouse.Y = e.Y + m_Offset;
            if(tmrLongDown.Enabled == true)
            {
                StillInsideButtons(ptMouse);
            }
        }
        /// <summary>
        /// Checks only the button that started the repeat; leaving its rectangle stops the timer.
        /// The return value is always true, so only that side effect matters.
        /// </summary>
        private bool StillInsideButtons(Point ptMouse)
        {
            bool bResult = true;
            Page myPage = m_PageHome.Pages[m_CurrentPage];
            MimicButtons aButton;
            Point pt;
            pt = new Point();
            pt.X = ptMouse.X;
            pt.Y = ptMouse.Y;

            aButton = myPage.Buttons[m_CurrentButton];
            if(aButton.Enabled == true)
                {
                    if((pt.X >= aButton.X) && (pt.X <= (aButton.X + aButton.Width)))
                    {
                        if((pt.Y >= aButton.Y) && (pt.Y <= (aButton.Y + aButton.Height)))
                        {
                            return true;
                        }
                   }
                }
            tmrLongDown.Enabled = false;
            return bResult;
        }

        private void panelFrame_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            tmrLongDown.Enabled = false;
        }
        /// <summary>
        /// Runs on the background thread. It opens the key device and a named event, then loops
        /// with a 50 ms wait so m_Exit is noticed within about 50 ms. If either handle fails,
        /// m_ButtonStatus stays negative and the thread ends; tmrButtons then matches no key and
        /// never applies the screen timeout.
        /// </summary>
        public void PollButtons()
        {
            int hGPIO = -1;
            
            var ManualResetEvent = IntPtr.Zero;
            var wait = -1;

            var cbBytesReturned = 0;
            Byte[] readBuffer = new Byte[4];
            Byte[] writeBuffer = new Byte[4];

            string port = "KEY1:";

            m_ButtonStatus = 0;
            try
            {
                hGPIO = (int)CommAPI.CreateFile(port);
                if (hGPIO == -1)
                {
                    m_ButtonStatus = -1;
                }
                ManualResetEvent = CommAPI.CreateEvent(false, false,"ButtonGPIOEvent");

                if (ManualResetEvent == IntPtr.Zero)
                {
                    m_ButtonStatus = -2;
                }
                if(m_ButtonStatus == 0)
                {
                    while(true)
                    {
                        if(m_Exit == true)
                        {
                            return;
                        }
                        wait = CommAPI.WaitForSingleObject(ManualResetEvent, 50);
                        if(wait == 0)//event coming, read buffer
                        {
                            try
                            {
                                CommAPI.DeviceIoControlCE(hGPIO, 0x00001001, writeBuffer, (Int32)writeBuffer.Length, readBuffer, readBuffer.Length, ref cbBytesReturned,(IntPtr)0);
                                // The four reply bytes are summed. Bytes {0,0,0,4} give 4, which
                                // tmrButtons maps to key 3, while a sum that is not a single bit
                                // value matches no key.
                                m_ButtonStatus = readBuffer[3] + readBuffer[2] + readBuffer[1] + readBuffer[0];
                            }
                            catch(Exception)
                            {
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Runs on the UI thread every 200 ms. m_ButtonStatus is not cleared after a key fires, so
        /// the same key action repeats on each tick until the poll thread reads a new value.
        /// </summary>
        private void tmrButtons_Tick(object sender, System.EventArgs e)
        {
            int nKey = 0;
            try
            {
                if(m_Exit == true)
                {
                    tmrButtons.Enabled = false;
                    m_PollThread.Abort();
                    System.Windows.Forms.Application.Exit();
                }
                // Refreshed on every tick, including while the screen is off.
                AdvLibWatchdogRefresh();
                if(m_ButtonStatus > 0)
                {
                    m_LastPress = DateTime.Now;
                    // A press while the screen is off only wakes it and returns to page 0; the
                    // press is consumed and fires no action.
                    if(m_SceenOn == false)
                    {
                        m_SceenOn = true;
                        AdvLibSetScreenOn();
                        SetCurrentPage(0);
                        m_ButtonStatus = 0;
                        return;
                    }
                }
                if(m_ButtonStatus == 0)
                {
                    TimeSpan ts = DateTime.Now -  m_LastPress;
                    if(m_PageHome.ScreenTimeout > 0)
                    {
                        // Compares the minutes part of the idle time; a timeout of 5 turns the
                        // screen off once six whole minutes have passed since the last press.
                        if(ts.Minutes > m_PageHome.ScreenTimeout)
                        {
                            if(m_SceenOn == true)
                            {
                                AdvLibSetScreenOff();
                                m_SceenOn = false;
                            }
                        }
                    }
                }
                else if(m_ButtonStatus == 1)
                {
                    nKey = 1;
                }
                else if(m_ButtonStatus == 2)
                {
                    nKey = 2;
                }
                else if(m_ButtonStatus == 4)
                {
                    nKey = 3;
                }
                else if(m_ButtonStatus == 8)
                {
                    nKey = 4;
                }
                else if(m_ButtonStatus == 16)
                {
                    nKey = 5;
                }
                else if(m_ButtonStatus == 32)
                {
                    nKey = 6;
                }
                else if(m_ButtonStatus == 64)
                {
                    nKey = 7;
                    // The exit key acts only when the exit marker file exists; it deletes the file
                    // and sets m_Exit, which the next tick and the poll thread act on.
                    if(File.Exists(m_FileExists) == true)
                    {
                        File.Delete(m_FileExists);
                        m_Exit = true;
                    }
                }
                if(nKey > 0)
                {
                    // Keys are numbered from 1, so key 7 uses Keys[6] of the current page.
                    MimicButtons aButton = m_PageHome.Pages[m_CurrentPage].Keys[nKey - 1];
                    FireButton(aButton,false);
                }
            }
            catch
            {
            }
        }

        private void tmrRestart_Tick(object sender, System.EventArgs e)
        {
            // The marker is deleted before reloading so one file triggers one reload; the page is
            // reset first so LoadCurrentPage shows page 0. A config file that cannot be read is
            // traced, and the project already loaded stays.
            if(File.Exists(m_FileRestart) == true)
            {
                File.Delete(m_FileRestart);
                m_CurrentPage = 0;
                try
                {
                    LoadConfigFile();
                }
                catch (Exception ex)
                {
                    SendTrace("08Invalid config: " + ex.Message);
                }
                // Also repaints the panel so the reloaded first page appears straight away.
                SetCurrentPage(0);
            }
        }
    }
}
