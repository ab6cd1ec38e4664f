/*
 * Drives a serial-port DALI interface through direct Win32 calls. Open creates an exclusive handle
 * to COMn and configures it with SetDCB and SetTimeOuts; Write, Read and InQue then use that one
 * handle until Close invalidates it. DaliSend and DaliSendEx turn an address type, address and
 * command into a seven-byte frame that ends in an XOR checksum from GetCrc. They discard stale
 * input, write the frame, and poll for a three-byte reply through ExtractData, sending the frame a
 * second time for some commands. Init performs a similar write-then-poll exchange with fixed
 * bytes. Validate derives a key from a network adapter's MAC address, compares it with the first
 * line of DaliMon.lic, and shares m_Reader with the three file helpers.
 */
using System;
using System.IO;
using System.Collections.Specialized;


namespace DaliComm
{
	
	/// <summary>
	/// Holds at most one port handle at a time; apart from Open, the methods assume m_Handle is
	/// usable and turn exceptions into zero counts, null buffers or false.
	/// </summary>
	public class Dali232
	{
		private const uint ERROR_FILE_NOT_FOUND = 0x0002;
		private const uint ERROR_ACCESS_DENIED  = 0x0005;
		private const uint ERROR_IO_PENDING     = 997;

		private const int INVALID_HANDLE_VALUE  = -1;

		private const uint FILE_FLAG_OVERLAPPED = 0x40000000;

		private const uint OPEN_EXISTING  = 0x03;

		private const uint GENERIC_READ  = 0x80000000;
		private const uint GENERIC_WRITE = 0x40000000;
		/// <summary>
		/// READ_WRITE combines GENERIC_READ and GENERIC_WRITE (0x80000000 | 0x40000000 =
		/// 0xC0000000) and is the access mask Open passes to CreateFile.
		/// </summary>
		private const uint READ_WRITE    = 0xC0000000;

		private const uint CE_OVERRUN   = 0x0002; 
		private const uint CE_RXPARITY  = 0x0004; 
		private const uint CE_FRAME     = 0x0008; 
		private const uint CE_BREAK     = 0x0010; 
		private const uint CE_TXFULL    = 0x0100; 
		private const uint CE_PTO       = 0x0200; 
		private const uint CE_IOE       = 0x0400; 
		private const uint CE_DNS       = 0x0800;
		private const uint CE_OOP       = 0x1000;
		private const uint CE_MODE      = 0x8000;

		/// <summary>
		/// Address types for DaliSend and DaliSendEx: AT_COMMAND sends Addr itself as the address
		/// byte, AT_BALLAST and AT_GROUP derive that byte from Addr times two, and AT_BROADCAST
		/// starts from 0xFE.
		/// </summary>
		public const byte AT_COMMAND	= 3;
		public const byte AT_BALLAST	= 2;
		public const byte AT_GROUP		= 1;
		public const byte AT_BROADCAST	= 0;

		// General commands
		public const byte CMD_OFF				= 0;
		/// <summary>
		/// Values in this block travel as Cmd and land in byte 5 of the frame; DaliSend sends an
		/// indirect frame twice when Cmd is in the 0x20 to 0x80 range.
		/// </summary>
		public const byte CMD_UP				= 1;
		public const byte CMD_DOWN				= 2;
		public const byte CMD_STEP_UP			= 3;
		public const byte CMD_STEP_DOWN			= 4;
		public const byte CMD_RECALL_MAX		= 5;
		public const byte CMD_RECALL_MIN		= 6;
		public const byte CMD_STEPDOWN_AND_OFF	= 7;
		public const byte CMD_ON_AND_STEPUP		= 8;
		/// <summary>
		/// Each scene or group family is a base value plus an index from 0 to 15. For example,
		/// scene 5 is 16 + 5 = 21, and storing scene 5 is 64 + 5 = 69.
		/// </summary>
		public const byte CMD_GOTO_SCENE0		= 16;
		public const byte CMD_GOTO_SCENE1		= 17;
		public const byte CMD_GOTO_SCENE2		= 18;
		public const byte CMD_GOTO_SCENE3		= 19;
		public const byte CMD_GOTO_SCENE4		= 20;
		public const byte CMD_GOTO_SCENE5		= 21;
		public const byte CMD_GOTO_SCENE6		= 22;
		public const byte CMD_GOTO_SCENE7		= 23;
		public const byte CMD_GOTO_SCENE8		= 24;
		public const byte CMD_GOTO_SCENE9		= 25;
		public const byte CMD_GOTO_SCENE10		= 26;
		public const byte CMD_GOTO_SCENE11		= 27;
		public const byte CMD_GOTO_SCENE12		= 28;
		public const byte CMD_GOTO_SCENE13		= 29;
		public const byte CMD_GOTO_SCENE14		= 30;
		public const byte CMD_GOTO_SCENE15		= 31;
		public const byte CMD_RESET				= 32;
		public const byte CMD_STORE_DTR			= 33;
		public const byte CMD_STORE_MAX_LEVEL	= 42;
		public const byte CMD_STORE_MIN_LEVEL	= 43;
		public const byte CMD_STORE_SYSFAIL_LEVEL = 44;
		public const byte CMD_STORE_PWRON_LEVEL = 45;
		public const byte CMD_STORE_FADETIME	= 46;
		public const byte CMD_STORE_FADERATE	= 47;
		public const byte CMD_STORE_SCENE0		= 64;
		public const byte CMD_STORE_SCENE1		= 65;
		public const byte CMD_STORE_SCENE2		= 66;
		public const byte CMD_STORE_SCENE3		= 67;
		public const byte CMD_STORE_SCENE4		= 68;
		public const byte CMD_STORE_SCENE5		= 69;
		public const byte CMD_STORE_SCENE6		= 70;
		public const byte CMD_STORE_SCENE7		= 71;
		public const byte CMD_STORE_SCENE8		= 72;
		public const byte CMD_STORE_SCENE9		= 73;
		public const byte CMD_STORE_SCENE10		= 74;
		public const byte CMD_STORE_SCENE11		= 75;
		public const byte CMD_STORE_SCENE12		= 76;
		public const byte CMD_STORE_SCENE13		= 77;
		public const byte CMD_STORE_SCENE14		= 78;
		public const byte CMD_STORE_SCENE15		= 79;
		public const byte CMD_REMOVE_FROM_SCENE0  = 80; 
		public const byte CMD_REMOVE_FROM_SCENE1  = 81;
		public const byte CMD_REMOVE_FROM_SCENE2  = 82;
		public const byte CMD_REMOVE_FROM_SCENE3  = 83;
		public const byte CMD_REMOVE_FROM_SCENE4  = 84;
		public const byte CMD_REMOVE_FROM_SCENE5  = 85;
		public const byte CMD_REMOVE_FROM_SCENE6  = 86;
		public const byte CMD_REMOVE_FROM_SCENE7  = 87;
		public const byte CMD_REMOVE_FROM_SCENE8  = 88;
		public const byte CMD_REMOVE_FROM_SCENE9  = 89;
		public const byte CMD_REMOVE_FROM_SCENE10 = 90;
		public const byte CMD_REMOVE_FROM_SCENE11 = 91;
		public const byte CMD_REMOVE_FROM_SCENE12 = 92;
		public const byte CMD_REMOVE_FROM_SCENE13 = 93;
		public const byte CMD_REMOVE_FROM_SCENE14 = 94;
		public const byte CMD_REMOVE_FROM_SCENE15 = 95;
		public const byte CMD_ADD_TO_GROUP0   = 96;
		public const byte CMD_ADD_TO_GROUP1   = 97;
		public const byte CMD_ADD_TO_GROUP2   = 98;
		public const byte CMD_ADD_TO_GROUP3   = 99;
		public const byte CMD_ADD_TO_GROUP4   = 100;
		public const byte CMD_ADD_TO_GROUP5   = 101;
		public const byte CMD_ADD_TO_GROUP6   = 102;
		public const byte CMD_ADD_TO_GROUP7   = 103;
		public const byte CMD_ADD_TO_GROUP8   = 104;
		public const byte CMD_ADD_TO_GROUP9   = 105;
		public const byte CMD_ADD_TO_GROUP10  = 106;
		public const byte CMD_ADD_TO_GROUP11  = 107;
		public const byte CMD_ADD_TO_GROUP12  = 108;
		public const byte CMD_ADD_TO_GROUP13  = 109;
		public const byte CMD_ADD_TO_GROUP14  = 110;
		public const byte CMD_ADD_TO_GROUP15  = 111;
		public const byte CMD_REMOVE_FROM_GROUP0  = 112;
		public const byte CMD_REMOVE_FROM_GROUP1  = 113;
		public const byte CMD_REMOVE_FROM_GROUP2  = 114;
		public const byte CMD_REMOVE_FROM_GROUP3  = 115;
		public const byte CMD_REMOVE_FROM_GROUP4  = 116;
		public const byte CMD_REMOVE_FROM_GROUP5  = 117;
		public const byte CMD_REMOVE_FROM_GROUP6  = 118;
		public const byte CMD_REMOVE_FROM_GROUP7  = 119;
		public const byte CMD_REMOVE_FROM_GROUP8  = 120;
		public const byte CMD_REMOVE_FROM_GROUP9  = 121;
		public const byte CMD_REMOVE_FROM_GROUP10 = 122;
		public const byte CMD_REMOVE_FROM_GROUP11 = 123;
		public const byte CMD_REMOVE_FROM_GROUP12 = 124;
		public const byte CMD_REMOVE_FROM_GROUP13 = 125;
		public const byte CMD_REMOVE_FROM_GROUP14 = 126;
		public const byte CMD_REMOVE_FROM_GROUP15 = 127;
		public const byte CMD_STORE_SHORT_ADDR    = 128;
				
		// Device specific commands
		public const byte CMD_QUERY_STATUS			= 144;
		/// <summary>
		/// DaliSend selects the 0x83 header for indirect frames whose Cmd falls between this value
		/// (144) and 0xFD, so every query from here down the block takes that header.
		/// </summary>
		public const byte CMD_QUERY_BALLAST			= 145;
		public const byte CMD_QUERY_LAMPFAILURE		= 146;
		public const byte CMD_QUERY_LAMP_POWERON	= 147;
		public const byte CMD_QUERY_LIMIT_ERROR		= 148;
		public const byte CMD_QUERY_RESET_STATE		= 149;
		public const byte CMD_QUERY_MISSING_SHORTADDR	= 150;
		public const byte CMD_QUERY_VERSIONNUMBER	= 151;
		public const byte CMD_QUERY_CONTENT_DTR		= 152;
		public const byte CMD_QUERY_DEVICETYPE		= 153;
		public const byte CMD_QUERY_PHYSICAL_MINIMUMLEVEL = 154;
		public const byte CMD_QUERY_POWER_FAILURE	= 155;
		public const byte CMD_QUERY_ACTUAL_LEVEL	= 160;
		public const byte CMD_QUERY_MAX_LEVEL		= 161;
		public const byte CMD_QUERY_MIN_LEVEL		= 162;
		public const byte CMD_QUERY_POWERON_LEVEL	= 163;
		public const byte CMD_QUERY_SYSFAILLEVEL	= 164;
		public const byte CMD_QUERY_FADETIME_FADERATE = 165;
		public const byte CMD_QUERY_SCENELEVEL0		= 176;
		public const byte CMD_QUERY_SCENELEVEL1		= 177;
		public const byte CMD_QUERY_SCENELEVEL2		= 178;
		public const byte CMD_QUERY_SCENELEVEL3		= 179;
		public const byte CMD_QUERY_SCENELEVEL4		= 180;
		public const byte CMD_QUERY_SCENELEVEL5		= 181;
		public const byte CMD_QUERY_SCENELEVEL6		= 182;
		public const byte CMD_QUERY_SCENELEVEL7		= 183;
		public const byte CMD_QUERY_SCENELEVEL8		= 184;
		public const byte CMD_QUERY_SCENELEVEL9		= 185;
		public const byte CMD_QUERY_SCENELEVEL10	= 186;
		public const byte CMD_QUERY_SCENELEVEL11	= 187;
		public const byte CMD_QUERY_SCENELEVEL12	= 188;
		public const byte CMD_QUERY_SCENELEVEL13	= 189;
		public const byte CMD_QUERY_SCENELEVEL14	= 190;
		public const byte CMD_QUERY_SCENELEVEL15	= 191;
		public const byte CMD_QUERY_GROUPS0_7		= 192;
		public const byte CMD_QUERY_GROUPS8_15		= 193;
		public const byte CMD_QUERY_RANDOMADDRESS_H = 194;
		public const byte CMD_QUERY_RANDOMADDRESS_M = 195;
		public const byte CMD_QUERY_RANDOMADDRESS_L = 196;
		

		
		// Hardware commands
		public const byte CMD_TERMINATE				= 161;
		/// <summary>
		/// These values travel as Addr with AT_COMMAND, not as Cmd. Some share numbers with the
		/// query constants above (161 with CMD_QUERY_MAX_LEVEL, 165 with
		/// CMD_QUERY_FADETIME_FADERATE), so a value's meaning depends on which parameter carries
		/// it.
		/// </summary>
		public const byte CMD_INITIALISE			= 165;
		public const byte CMD_RANDOMISE				= 167;
		public const byte CMD_COMPARE				= 169;
		public const byte CMD_WITHDRAW				= 171;
		public const byte CMD_SEARCHADDRH			= 177;
		public const byte CMD_SEARCHADDRM			= 179;
		public const byte CMD_SEARCHADDRL			= 181;
		public const byte CMD_PROGRAM_SHORT_ADDRESS	= 183;
		public const byte CMD_DATA_TRANSFER_REGISTER= 163;
		public const byte CMD_VERIFY_SHORT_ADDRESS	= 185;
		public const byte CMD_QUERY_SHORT_ADDRESS	= 187;

		/// <summary>
		/// Read only when Open builds the device name, so a change takes effect only when the port
		/// is next opened.
		/// </summary>
		private int		m_Port;			// Port number
		/// <summary>
		/// Set to INVALID_HANDLE_VALUE by the constructor and by Close; only a successful
		/// CreateFile in Open makes it usable.
		/// </summary>
		private IntPtr	m_Handle;		// Dali232 handle

		/// <summary>
		/// Shared by OpenTextToFile, ReadKey and CloseTextToFile, which must be called in that
		/// order.
		/// </summary>
		private StreamReader	m_Reader;
		/// <summary>
		/// Open creates the port handle only while this is true; the constructor sets it to true
		/// and Licensed exposes it.
		/// </summary>
		private bool m_Validate;

		private COMSTAT	m_cs;			// Handled in the class because of the overhead in
										//   allocating the COMSTAT structure everytime it
										//   is needed
		
		internal struct Dcb 
		{										// Device Control Block structure
			/// <summary>
			/// Fields are marshalled in declaration order into the Win32 DCB, so they must not be
			/// reordered; SetDCB fills DCBLength from Marshal.SizeOf.
			/// </summary>
			internal uint DCBLength;			// Sizeof(DCB) 
			internal uint BaudRate;				// Baudrate at which running 
			/// <summary>
			/// The flag bits are read and written only through the properties below, using the
			/// masks and sections built in the static constructor.
			/// </summary>
			private BitVector32 Flags;			// Must be BitVector32 otherwise marshaling will not work
			public uint wReserved;				// Not currently used 
			public uint XonLim;					// Transmit X-ON threshold 
			public uint XoffLim;				// Transmit X-OFF threshold 
			internal byte ByteSize;
			internal Parity Parity;
			internal StopBits StopBits;
			public char XonChar;				// Tx and Rx X-ON character 
			public char XoffChar;				// Tx and Rx X-OFF character 
			public char ErrorChar;				// Error replacement character 
			public char EofChar;				// End of Input character 	
			public char EvtChar;				// Received Event character 
			public uint wReserved1;				// Fill for now. 

			/// <summary>
			/// Single-bit masks; the static constructor computes them once per process.
			/// </summary>
			private static readonly int fBinary;
			private static readonly int fParity;
			private static readonly int fOutxCtsFlow;
			private static readonly int fOutxDsrFlow;
			private static readonly BitVector32.Section fDtrControl;
			private static readonly int fDsrSensitivity;
			private static readonly int fTXContinueOnXoff;
			private static readonly int fOutX;
			private static readonly int fInX;
			private static readonly int fErrorChar;
			private static readonly int fNull;
			private static readonly BitVector32.Section fRtsControl;
			private static readonly int fAbortOnError;

			/// <summary>
			/// Builds the masks in bit order. fBinary through fOutxDsrFlow take bits 0 to 3, and
			/// two masks are skipped for the two-bit DTR field at bits 4 to 5. fDsrSensitivity
			/// through fNull take bits 6 to 11, two more are skipped for RTS at bits 12 to 13, and
			/// fAbortOnError is bit 14. This mirrors the Win32 DCB bitfield, so adding or removing
			/// a step shifts every later flag.
			/// </summary>
			static Dcb() 
			{
				fBinary = BitVector32.CreateMask();
				fParity = BitVector32.CreateMask(fBinary);
				fOutxCtsFlow = BitVector32.CreateMask(fParity);
				fOutxDsrFlow = BitVector32.CreateMask(fOutxCtsFlow);
				int mask = BitVector32.CreateMask(fOutxDsrFlow);
				mask = BitVector32.CreateMask(mask);
				fDsrSensitivity = BitVector32.CreateMask(mask);
				fTXContinueOnXoff = BitVector32.CreateMask(fDsrSensitivity);
				fOutX = BitVector32.CreateMask(fTXContinueOnXoff);
				fInX = BitVector32.CreateMask(fOutX);
				fErrorChar = BitVector32.CreateMask(fInX);
				fNull = BitVector32.CreateMask(fErrorChar);
				mask = BitVector32.CreateMask(fNull);
				mask = BitVector32.CreateMask(mask);
				fAbortOnError = BitVector32.CreateMask(mask);
				// Sections repeat the same walk. Four one-bit sections cover bits 0 to 3, so
				// fDtrControl (maximum 2, hence two bits) lands at bits 4 to 5. Six more one-bit
				// sections bring fRtsControl (maximum 3) to bits 12 to 13.
				BitVector32.Section sect = BitVector32.CreateSection((short)1);
				sect = BitVector32.CreateSection((short)1, sect);
				sect = BitVector32.CreateSection((short)1, sect);
				sect = BitVector32.CreateSection((short)1, sect);
				fDtrControl = BitVector32.CreateSection((short)2, sect);
				sect = BitVector32.CreateSection((short)1, fDtrControl);
				sect = BitVector32.CreateSection((short)1, sect);
				sect = BitVector32.CreateSection((short)1, sect);
				sect = BitVector32.CreateSection((short)1, sect);
				sect = BitVector32.CreateSection((short)1, sect);
				sect = BitVector32.CreateSection((short)1, sect);
				fRtsControl = BitVector32.CreateSection((short)3, sect);
				sect = BitVector32.CreateSection((short)1, fRtsControl);
			}

			public bool Binary 
			{
				get { return Flags[fBinary]; }
				set { Flags[fBinary] = value; }
			}

			public bool CheckParity 
			{
				get { return Flags[fParity]; }
				set { Flags[fParity] = value; }
			}

			public bool OutxCtsFlow 
			{
				get { return Flags[fOutxCtsFlow]; }
				set { Flags[fOutxCtsFlow] = value; }
			}

			public bool OutxDsrFlow 
			{
				get { return Flags[fOutxDsrFlow]; }
				set { Flags[fOutxDsrFlow] = value; }
			}

			/// <summary>
			/// The enum is stored as an integer in the two-bit section; for example, Handshake (2)
			/// sets bit 5 and clears bit 4.
			/// </summary>
			public DtrControl DtrControl 
			{
				get { return (DtrControl)Flags[fDtrControl]; }
				set { Flags[fDtrControl] = (int)value; }
			}

			public bool DsrSensitivity 
			{
				get { return Flags[fDsrSensitivity]; }
				set { Flags[fDsrSensitivity] = value; }
			}

			public bool TxContinueOnXoff 
			{
				get { return Flags[fTXContinueOnXoff]; }
				set { Flags[fTXContinueOnXoff] = value; }
			}

			public bool OutX 
			{
				get { return Flags[fOutX]; }
				set { Flags[fOutX] = value; }
			}

			public bool InX 
			{
				get { return Flags[fInX]; }
				set { Flags[fInX] = value; }
			}

			public bool ReplaceErrorChar 
			{
				get { return Flags[fErrorChar]; }
				set { Flags[fErrorChar] = value; }
			}

			public bool Null 
			{
				get { return Flags[fNull]; }
				set { Flags[fNull] = value; }
			}

			/// <summary>
			/// Enable (1), which SetDCB uses, sets bit 12 and clears bit 13.
			/// </summary>
			public RtsControl RtsControl 
			{
				get { return (RtsControl)Flags[fRtsControl]; }
				set { Flags[fRtsControl] = (int)value; }
			}

			public bool AbortOnError 
			{
				get { return Flags[fAbortOnError]; }
				set { Flags[fAbortOnError] = value; }
			}
		}

		/// <summary>
		/// These values are written unchanged into the DCB, so they must keep the Win32 numbering.
		/// </summary>
		public enum DtrControl 
		{
			Disable		= 0,
			Enable		= 1,
			Handshake	= 2
		}
	
		public enum RtsControl 
		{
			Disable		= 0,
			Enable		= 1,
			Handshake	= 2,
			Toggle		= 3
		}

		/// <summary>
		/// Stored directly in Dcb.Parity, so the values must stay the Win32 parity codes.
		/// </summary>
		public enum Parity 
		{
			None = 0,
			Odd = 1,
			Even = 2,
			Mark = 3,
			Space = 4
		}

		/// <summary>
		/// One is 0 here, not 1, because the value is the Win32 stop-bit code rather than a count
		/// of bits.
		/// </summary>
		public enum StopBits 
		{
			One = 0,
			One5 = 1,
			Two = 2
		}

		public struct SECURITY_ATTRIBUTES 
		{
			public int nLength;
			public IntPtr lpSecurityDescriptor;
			public bool bInheritHandle;
		}

		/// <summary>
		/// Field order matches the Win32 COMMTIMEOUTS structure; all values are in milliseconds.
		/// </summary>
		protected internal struct COMMTIMEOUTS 
		{
			internal uint readIntervalTimeout;
			internal uint readTotalTimeoutMultiplier;
			internal uint readTotalTimeoutConstant; 
			internal uint writeTotalTimeoutMultiplier;
			internal uint writeTotalTimeoutConstant; 
		}

		/// <summary>
		/// Filled by ClearCommError in InQue; only cbInQue, the number of bytes waiting to be read,
		/// is used.
		/// </summary>
		internal struct COMSTAT 
		{
			internal uint Flags;
			internal uint cbInQue;
			internal uint cbOutQue;
		}


		/// <summary>
		/// Every read and write call below passes a zero overlapped pointer, and Open does not
		/// request overlapped mode, so all I/O here is synchronous.
		/// </summary>
		[System.Runtime.InteropServices.DllImport("kernel32.dll", SetLastError=true)]
		private static extern IntPtr CreateFile(string lpFileName, uint dwDesiredAccess, uint dwShareMode, 
																	IntPtr lpSecurityAttributes, uint dwCreationDisposition, 
																	uint dwFlagsAndAttributes, IntPtr hTemplateFile);
		[System.Runtime.InteropServices.DllImport("kernel32.dll")]
		private static extern bool CloseHandle(IntPtr hObject);


		[System.Runtime.InteropServices.DllImport("kernel32.dll", SetLastError=true)]
		private static extern bool ReadFile(IntPtr hFile,
											[System.Runtime.InteropServices.Out] byte[] lpBuffer,
											uint nNumberOfBytesToRead,
											out uint nNumberOfBytesRead,
											IntPtr lpOverlapped);

		[System.Runtime.InteropServices.DllImport("kernel32.dll", SetLastError=true)]
		private static extern bool WriteFile(IntPtr fFile, 
										byte[] lpBuffer,
										uint nNumberOfBytesToWrite,
										out uint lpNumberOfBytesWritten,
										IntPtr lpOverlapped);	
	
		[System.Runtime.InteropServices.DllImport("kernel32.dll")]
		private static extern bool PurgeComm(IntPtr hFile, uint flags);

		/// <summary>
		/// ClearCommError both reports and resets the port's error flags, so each InQue call also
		/// clears any pending line errors.
		/// </summary>
		[System.Runtime.InteropServices.DllImport("kernel32.dll")]
		private static extern bool ClearCommError(IntPtr hFile, out uint lpErrors, out COMSTAT cs);
		
		[System.Runtime.InteropServices.DllImport("kernel32.dll", SetLastError=true)]
		private static extern bool SetCommState(IntPtr hFile, [System.Runtime.InteropServices.In] ref Dcb lpDCB);

		[System.Runtime.InteropServices.DllImport("kernel32.dll", SetLastError=true)]
		private static extern bool GetCommState(IntPtr hFile, ref Dcb lpDCB);

		[System.Runtime.InteropServices.DllImport("kernel32.dll")]
		internal static extern bool SetCommTimeouts(IntPtr hFile, [System.Runtime.InteropServices.In] ref COMMTIMEOUTS lpCommTimeouts);
	
		[System.Runtime.InteropServices.DllImport("kernel32.dll")]
		private static extern bool GetCommTimeouts(IntPtr hFile, out COMMTIMEOUTS lpCommTimeouts);


		// Public methods
		public Dali232()
		{
			// The first assignment is replaced at once. The handle starts invalid, so calling
			// Close before Open skips CloseHandle.
			m_Handle = new IntPtr();
			m_Handle = new System.IntPtr(INVALID_HANDLE_VALUE);
			m_Validate = true;
		}


		/// <summary>
		/// Must be set before Open; for example, 3 opens \\.\COM3.
		/// </summary>
		public int Port 
		{
			get { return m_Port; }
			set { m_Port = value; }
		}

		/// <summary>
		/// Reports m_Validate, the same flag Open checks before it creates the handle.
		/// </summary>
		public bool Licensed
		{
			get { return m_Validate; }
		}

		/// <summary>
		/// Returns true only when CreateFile yields a usable handle. The port is then set to 19200
		/// baud, 8 data bits and one stop bit, with a 1000 ms write constant.
		/// </summary>
		public bool Open()
		{
			bool bReturn = false;
			try
			{
				// Clear the comm status in case opening the port fails
				m_cs = new COMSTAT();

		
				if(m_Validate==true)
				{
					// The \\.\ device-namespace prefix lets names such as COM10 resolve. Share
					// mode 0 makes the handle exclusive, and flags 0 keep I/O synchronous, which
					// Write and Read depend on.
					m_Handle = CreateFile("\\\\.\\COM" + m_Port.ToString(),
											READ_WRITE,
											0,
											IntPtr.Zero,
											OPEN_EXISTING,
											0,
											IntPtr.Zero);
				
					// On failure m_Handle holds INVALID_HANDLE_VALUE, so a later Close skips
					// CloseHandle.
					if(m_Handle == new IntPtr(INVALID_HANDLE_VALUE))
					{
                        bReturn = false;															
					}
					else
					{	
						// SetDCB and SetTimeOuts both need the new handle and report no result, so
						// true reflects only the CreateFile outcome.
						SetDCB();
						SetTimeOuts(1000, 0);
						bReturn = true;
					}
				}
			}
			catch
			{
				bReturn = false;

			}
			
			return bReturn;
		}


		/// <summary>
		/// Both paths reset m_Handle, so a second Close skips CloseHandle.
		/// </summary>
		public void Close()
		{	

			try
			{
				if(m_Handle != new IntPtr(INVALID_HANDLE_VALUE))
				{
					CloseHandle(m_Handle);
				}
			 m_Handle = new IntPtr(INVALID_HANDLE_VALUE);
			}
			catch
			{
				 m_Handle = new IntPtr(INVALID_HANDLE_VALUE);
     		}
		}


		/// <summary>
		/// Reads the current state first so that fields not set here, such as the XON/XOFF
		/// characters, keep the driver's values. It then overrides the line settings and writes the
		/// block back.
		/// </summary>
		private void SetDCB()
		{
			Dcb dcb;
			dcb = new Dcb();

			try
			{
				// DCBLength must hold the marshalled size before GetCommState and SetCommState
				// will accept the block.
				dcb.DCBLength = Convert.ToUInt32(System.Runtime.InteropServices.Marshal.SizeOf(dcb));

				GetCommState(m_Handle, ref dcb);
				dcb.BaudRate = 19200;							
				dcb.Parity = Parity.None;
				dcb.StopBits = StopBits.One;
				dcb.ByteSize  = 8;
				dcb.DsrSensitivity = false;
				dcb.DtrControl = DtrControl.Disable;
				dcb.OutxCtsFlow = false;
				dcb.OutxDsrFlow= false;					
				dcb.AbortOnError= false;
				dcb.RtsControl = RtsControl.Enable;
				dcb.TxContinueOnXoff = false;
				dcb.CheckParity = true;
				dcb.InX = false;
				dcb.Binary = true;
				dcb.DsrSensitivity = false;      
				dcb.XoffLim	=  1249536;
				dcb.XonLim	=  524800;
			
				SetCommState(m_Handle, ref dcb);
			}
			catch
			{
			}
		}

		/// <summary>
		/// wttc becomes the write constant and wttm the per-byte multiplier, with wttm 0 selecting
		/// a platform default. Windows limits a write to multiplier times bytes plus constant.
		/// Open's call (1000, 0) therefore allows 1000 ms for any frame on NT-family systems, and 7
		/// × 10000 + 1000 = 71000 ms for a seven-byte frame on other platforms.
		/// </summary>
		private void SetTimeOuts(uint wttc, uint wttm)
		{
			COMMTIMEOUTS ctmo;
			ctmo = new COMMTIMEOUTS();

			// GetCommTimeouts fills the struct first, but every field is then overwritten, so
			// nothing depends on its result.
			GetCommTimeouts(m_Handle, out ctmo);
			// A MAXDWORD interval with zero read totals makes ReadFile return at once with
			// whatever is already buffered, even nothing. This is why ExtractData polls InQue
			// instead of blocking in Read.
			ctmo.readIntervalTimeout			= uint.MaxValue;
			ctmo.readTotalTimeoutConstant		= 0;
			ctmo.readTotalTimeoutMultiplier		= 0;
			if(wttm == 0)
			{
                if(Environment.OSVersion.Platform == PlatformID.Win32NT) 
				{
					ctmo.writeTotalTimeoutMultiplier	= 0;
				}
				else 
				{
			        // The cycle time of a Dali interface without Schneider extensions is
			        //   4165 useconds, and the write operation has to  have
			        //   completed once the cycle time has elapsed, i.e. the 
			        //   transmission shall not take more than  4165 useconds.
			        //   The platform you seem to be using is Win 95/98 (and not Windows NT/2000/XP).
			        //   Therefore the DaliLib might use only a millisecond-based timing.
			        //   In other words it might not be possible to set the precise TotalTimeoutMultiplier
			        //   on a not Windows NT/2000/XP-based PC

					ctmo.writeTotalTimeoutMultiplier	= 10000;
				}
			}
			else
			{
				ctmo.writeTotalTimeoutMultiplier	= wttm;
			}
			ctmo.writeTotalTimeoutConstant		= wttc;

			SetCommTimeouts(m_Handle,ref ctmo);
		}

		/// <summary>
		/// Sends the whole array in one synchronous WriteFile and returns the byte count it
		/// reports; a null array throws inside the try and yields 0.
		/// </summary>
		public uint Write(byte[] btMsg)
		{
			uint uiWritten;
			uint uiToWrite;

			IntPtr ol = new System.IntPtr(0);
			try
			{	
				uiToWrite = Convert.ToUInt32(btMsg.Length);
			
				WriteFile(m_Handle, btMsg, uiToWrite, out uiWritten, ol);
			}
			catch
			{
			 	uiWritten	=	0;
			}

			return uiWritten;
		}

		/// <summary>
		/// The buffer is always nNumberOfBytesToRead long even when fewer bytes arrive, so callers
		/// must use the returned count, not btMsg.Length. With the timeouts from SetTimeOuts, this
		/// call returns immediately.
		/// </summary>
		public uint Read(out byte[] btMsg, uint nNumberOfBytesToRead)
		{
			uint nReceived;
			IntPtr ol = new System.IntPtr(0);

			btMsg = null;
			try
			{
				btMsg	=	new byte[nNumberOfBytesToRead];

				ReadFile(m_Handle, btMsg, nNumberOfBytesToRead, out nReceived, ol);	
  
			}
			catch
			{
				nReceived = 0;
			}
		
			return nReceived;
		}


		/// <summary>
		/// Writes the single byte 0x43, pauses 200 ms, then sends the eight-byte sequence, whose
		/// last byte stays 0. It then waits for a three-byte reply and returns it, or null if none
		/// arrives within ExtractData's window or an exception occurs.
		/// </summary>
		public byte[] Init()
		{
			byte[] btInit		= new byte[8];
			byte[] btQuerymsg	= null;
			byte[] btData		= new byte[1];
			uint			uiWritten;

			IntPtr			ol = new System.IntPtr(0);
			
			try
			{
				btInit[0] = 0xC0;
				btInit[1] = 0;
				btInit[2] = 0;
				btInit[3] = 0;
				btInit[4] = 0;
				btInit[5] = 1;
				btInit[6] = 0xC1;
				btData[0] = 0x43;
				WriteFile(m_Handle, btData, Convert.ToUInt32(1),out uiWritten, ol);
				System.Threading.Thread.Sleep(200);
				Write(btInit);
				ExtractData(out btQuerymsg);
			}
			catch
			{
			}
			return btQuerymsg;
		}
		
		/// <summary>
		/// XORs the first nLen bytes: nLen 0 yields 0, and an nLen beyond the array throws. For the
		/// frame A3 00 00 00 0B 05 the result is 0xA3 ^ 0x0B ^ 0x05 = 0xAD.
		/// </summary>
		public void GetCrc(byte[] szString, ref byte cCRC, int nLen)
		{
			int count;
			byte cSum = 0;
			for(count = 0; count < nLen; count++)
			{
				cSum ^= szString[count];
			}
			cCRC = cSum;
		}


		/// <summary>
		/// Waits 50 ms, then polls InQue without sleeping until at least three bytes are queued,
		/// and reads exactly three. The loop tests TimeSpan.Seconds, so it keeps polling until two
		/// seconds have elapsed. Returns 3 after a read (the buffer length, not ReadFile's count),
		/// or 0 with btMsg left null.
		/// </summary>
		private uint ExtractData( out byte[] btMsg)
		{
			btMsg = null;
			System.DateTime StartTime = System.DateTime.Now;
			System.TimeSpan TimeDiff = System.DateTime.Now- StartTime;

			System.Threading.Thread.Sleep(50);
			while(TimeDiff.Seconds <= 1)
			{	
				if(InQue() >= 3)
				{			
					Read(out btMsg, 3);
					break;
				}
				TimeDiff = System.DateTime.Now - StartTime;
			}
			
			return (btMsg == null) ? (uint) 0 : (uint) btMsg.Length;
		}
		
		/// <summary>
		/// Sends one frame: header byte, three zeros, address byte, Cmd, and the XOR of those six
		/// bytes. Returns ExtractData's reply length (3 or 0), or 0 after an exception; btMsg holds
		/// the reply to the last send.
		/// </summary>
		public uint DaliSend(byte AddrType, byte Addr, bool Direct, byte Cmd 
							, out byte[] btMsg)
		{
			byte	[]	btMsg2	= new byte[7];
			byte	[]	buffer;
			byte	cmd;
			uint	blen		= 1;
			bool	bForceRepeat;
			byte	arrdby;

			btMsg = null;

			// Drains up to 100 leftover bytes so that a late reply to an earlier frame is not
			// taken as this frame's answer; the drained bytes are discarded.
			Read(out buffer, 100);

            #region Determine command few AddrType
			if(AddrType == AT_COMMAND)
			{
				// In AT_COMMAND mode Addr carries the hardware command itself, and Cmd becomes the
				// data byte.
				cmd = Addr;
				// Only these three hardware commands take the 0x83 header; every other one takes
				// 0xA3.
				if(Addr==CMD_COMPARE || Addr==CMD_QUERY_SHORT_ADDRESS || Addr==CMD_VERIFY_SHORT_ADDRESS)
				{
					arrdby		= 0x83;
				}
				else
				{
					arrdby		= 0xA3;
				}

				// INITIALISE and RANDOMISE are always sent twice.
				if(Addr==CMD_INITIALISE || Addr==CMD_RANDOMISE)
				{
					bForceRepeat = true;
				}
				else
				{
					bForceRepeat = false;
				}
			}
			else
			{
				if(AddrType == AT_BROADCAST)
				{
 					// Broadcast ignores Addr here and starts from 0xFE, so an indirect broadcast
 					// becomes 0xFF.
 					cmd	=	0xfe;
				}
				else
				{
					// Doubling leaves the low bit free to mark indirect frames: ballast 5 with
					// Direct false gives 5 × 2 + 1 = 11 (0x0B). An Addr of 128 or more wraps,
					// because the product is cast to byte.
					cmd	=	(byte)(Addr*2);
				}

				if(!Direct)
				{
					cmd++;
				}

				if(AddrType == AT_GROUP)
				{
					// 0x80 is added after the low bit is set, so group 3 sent indirectly gives 3 ×
					// 2 + 1 + 0x80 = 0x87.
					cmd	+=	0x80;
				}

				// Indirect frames with Cmd from 0x20 to 0x80, or from 0xE0 to 0xF0, are sent
				// twice; Direct frames are never repeated.
				if(!Direct && ((Cmd >= 0x20 && Cmd <= 0x80) || (Cmd >= 0xE0 && Cmd <= 0xF0)))
					bForceRepeat = true;
				else
					bForceRepeat = false;
			
				// Indirect frames with Cmd from CMD_QUERY_STATUS (144) to 0xFD take the 0x83
				// header, for example CMD_QUERY_ACTUAL_LEVEL (160); Direct frames take 0xA3.
				if(!Direct && Cmd >= CMD_QUERY_STATUS && Cmd <= 0xFD)
				{
					arrdby = 0x83;
				}
				else
				{
					arrdby = 0xa3;
				}

				// A broadcast whose Addr equals 0xA3, the CMD_DATA_TRANSFER_REGISTER value,
				// replaces both the header and the address byte with 0xA3, overriding the choices
				// made above.
				if(AddrType == AT_BROADCAST && Addr == 0xa3)
				{
				   arrdby = 0xa3;
				   cmd = 0xa3;
				}
			}
            #endregion
            #region Send command
			try
			{
				btMsg2[0] = arrdby;
                btMsg2[1] = 0;
                btMsg2[2] = 0;
                btMsg2[3] = 0;
                btMsg2[4] = cmd;
				btMsg2[5] = Cmd;
				byte crc	= 0;
				// The checksum covers bytes 0 to 5 and is stored in byte 6, the last of the seven.
				GetCrc(btMsg2, ref crc, 6);
				btMsg2[6] = crc;

				Write(btMsg2);
				blen = ExtractData(out btMsg);

				// The repeat follows after 30 ms, and its reply replaces the first, so blen and
				// btMsg reflect only the second send.
				if(bForceRepeat == true)
				{
					System.Threading.Thread.Sleep(30);
					Write(btMsg2);
					blen = ExtractData(out btMsg);
				}
			}
			catch
			{
				blen = 0;
			}
            #endregion
			return blen;
		}
		
		/// <summary>
		/// Builds and sends frames the same way as DaliSend, but for addressed and broadcast frames
		/// the caller's bForceRepeat can add a repeat. The 0xE0 to 0xF0 range that DaliSend repeats
		/// is not included here.
		/// </summary>
		public uint DaliSendEx(byte AddrType, byte Addr, bool Direct, byte Cmd 
			,bool bForceRepeat,out byte[] btMsg)
		{
			
			byte	[]	buffer;

			byte	[]	btMsg2	= new byte[7];
			
			byte	cmd;
			uint	blen		= 1;
			btMsg				= null;
			byte	arrdby;
			
			Read(out buffer, 100);

            #region Determine command few AddrType
			if(AddrType == AT_COMMAND)
			{
				cmd = Addr;
				if(Addr==CMD_COMPARE || Addr==CMD_QUERY_SHORT_ADDRESS || Addr==CMD_VERIFY_SHORT_ADDRESS)
				{
					arrdby		= 0x83;
				}
				else
				{
					arrdby		= 0xA3;
				}

				// In AT_COMMAND mode the caller's bForceRepeat is overwritten, so only INITIALISE
				// and RANDOMISE repeat.
				if(Addr==CMD_INITIALISE || Addr==CMD_RANDOMISE)
				{
					bForceRepeat = true;
				}
				else
				{
					bForceRepeat = false;
				}
			}
			else
			{
				if(AddrType == AT_BROADCAST)
				{
					cmd	=	0xfe;
				}
				else
				{
					cmd	=	(byte)(Addr*2);
				}

				if(!Direct)
				{
					cmd++;
				}

				if(AddrType == AT_GROUP)
				{
					cmd	+=	0x80;
				}

				// A Direct frame never repeats, whatever the caller passed; an indirect one
				// repeats when requested or when Cmd is from 0x20 to 0x80.
				if(!Direct && ((Cmd >= 0x20 && Cmd <= 0x80) || bForceRepeat))
					bForceRepeat = true;
				else
					bForceRepeat = false;
			
				if(!Direct && Cmd >= CMD_QUERY_STATUS && Cmd <= 0xFD)
				{
					arrdby = 0x83;
				}
				else
				{
					arrdby = 0xa3;
				}

				if(AddrType == AT_BROADCAST && Addr == 0xa3)
				{
				   arrdby = 0xa3;
				   cmd = 0xa3;
				}
			}
            #endregion
            #region Send command
			try
			{
				btMsg2[0] = arrdby;
				btMsg2[1] = 0;
				btMsg2[2] = 0;
				btMsg2[3] = 0;
				btMsg2[4] = cmd;
				btMsg2[5] = Cmd;
				byte crc	= 0;
				GetCrc(btMsg2, ref crc, 6);
				btMsg2[6] = crc;

				Write(btMsg2);
				blen = ExtractData(out btMsg);

				if(bForceRepeat == true)
				{
					System.Threading.Thread.Sleep(30);
					Write(btMsg2);
					blen = ExtractData(out btMsg);
				}
			}
			catch
			{
				blen = 0;
			}
            #endregion
			return blen;	
		}

		/// <summary>
		/// Returns the number of bytes waiting in the driver's receive queue, or 0 when
		/// ClearCommError fails, as it does with an invalid handle.
		/// </summary>
		private uint InQue()
		{	
			uint uiErrors;

			if(ClearCommError(m_Handle, out uiErrors, out m_cs) == false)
			{
				return 0;
			}

			return m_cs.cbInQue;
		}


		/// <summary>
		/// Queries WMI Win32_NetworkAdapterConfiguration and keeps the MacAddress of the first
		/// IP-enabled adapter in enumeration order, with the colons removed. Every management
		/// object is disposed after it is inspected, and the result stays empty when no adapter
		/// qualifies.
		/// </summary>
		private string GetMACAddress()
		{
	
			System.Management.ManagementClass mc = new System.Management.ManagementClass("Win32_NetworkAdapterConfiguration");
			System.Management.ManagementObjectCollection moc = mc.GetInstances();
			string MACAddress = String.Empty;

			foreach(System.Management.ManagementObject mo in moc)
			{
				if(MACAddress.Equals(String.Empty)) 
				{
					if((bool)mo["IPEnabled"] == true) 
						MACAddress = mo["MacAddress"].ToString();
				}

				mo.Dispose();
			}

			MACAddress = MACAddress.Replace(":","");
			return MACAddress;

		}


		/// <summary>
		/// Returns true only when the first twelve characters of the first line of DaliMon.lic
		/// equal a key derived from the MAC address. A missing file, a line shorter than twelve
		/// characters or an empty file all lead to false.
		/// </summary>
		private bool Validate()
		{
			byte[] baHex = new byte[6];
			int nCount, nMul;
			int nHexCount = 0;
			string szHex;
			string szMac = GetMACAddress();
			string szKey;
			string szReadKey;


			try
			{
				// The file name is relative, so it is resolved against the process's current
				// directory.
				OpenTextToFile("DaliMon.lic");

				szReadKey = ReadKey();
				CloseTextToFile();

				if(szReadKey.Length<12)
					return false;

			}
			catch
			{
				return false;
			}
			
			szKey = string.Empty;

			// Parses the MAC two hex digits at a time into six bytes, which needs at least twelve
			// valid hex characters.
			for(nCount=0; nCount<12; nCount+=2)
			{
				szHex = szMac.Substring(nCount, 2);
				baHex[nHexCount++] = byte.Parse(szHex, System.Globalization.NumberStyles.HexNumber);
			}


			// nMul carries over between steps, so each key byte is 55 XORed with all MAC bytes up
			// to that position. It stays within 0 to 255, so Convert.ToByte cannot overflow. For
			// 00:11:22:33:44:55 the bytes are 37 26 04 37 73 26, giving the key 372604377326.
			nMul = 55;
			for(nCount=0; nCount<6; nCount++)
			{
				nMul = nMul^baHex[nCount];
				baHex[nCount] = Convert.ToByte(nMul);
				szKey += baHex[nCount].ToString("X2");
			}

			// Only the first twelve characters are compared, and the comparison is case-sensitive
			// against the uppercase X2 digits.
			szReadKey = szReadKey.Substring(0,12);

			if(szReadKey != szKey)
				return false;

			return true;
		}


		/// <summary>
		/// On failure this returns false and leaves m_Reader holding its earlier value.
		/// </summary>
		private bool OpenTextToFile(string FullPath)
		{
			bool bReturn = false;


			try
			{
				m_Reader = new StreamReader(FullPath);
				bReturn = true;
			}
			catch
			{
				
			}
			return bReturn;

		}

		/// <summary>
		/// Returns the next line of the file, or null at end of file; any exception, such as one
		/// from a null or closed reader, gives an empty string instead.
		/// </summary>
		private string ReadKey()
		{	
			string szRead = string.Empty;

			try
			{
				szRead = m_Reader.ReadLine();
			}
			catch
			{
				szRead = string.Empty;
			}
			return szRead;
		}

		/// <summary>
		/// Returns false when closing throws, for example when m_Reader is null; the field is not
		/// reset afterwards.
		/// </summary>
		private bool CloseTextToFile()
		{
			bool bReturn = false;
    
			try
			{
                m_Reader.Close();
				bReturn = true;
			}
			catch
			{

			}
			return bReturn;
		}

	}
}
