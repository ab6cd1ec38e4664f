/*
 * Sends commands to a controller reached over TCP port 1001 and parses its replies. Each request
 * is an ASCII frame: "$", a three-digit controller number, a three-digit command, a three-digit
 * data length, the data, "00" and "*". Most public methods build such a frame, copy it character
 * by character into a byte array and call SendMsg, which writes it and collects the reply in the
 * shared 120-byte m_In. Parsers then read fixed offsets out of m_In, so each reply must be used
 * before the next call on the same object. DaliSend and DaliSendEx pack one address/command pair
 * with an XOR check byte, or forward to a Dali232 object when SerialPort is set. Open must succeed
 * before any send, and the constructor checks a license file against the first IP-enabled network
 * adapter's hardware address.
 */
using System;
using System.Text;
using System.Net;
using System.Net.Sockets;
using System.Management;
using System.IO;

namespace DrameDex
{
    //Dali Commands
    public class DaliSocket : ICloneable
    {
        /// <summary>
        /// Standard command codes are sent as the data byte of a pair; an indirect DaliSend repeats
        /// codes 32 through 128, and ExpectResult treats codes of 144 and above as returning an
        /// answer.
        /// </summary>
        public const byte CMD_OFF = 0;
        public const byte CMD_UP = 1;
        public const byte CMD_DOWN = 2;
        public const byte CMD_STEP_UP = 3;
        public const byte CMD_STEP_DOWN = 4;
        public const byte CMD_RECALL_MAX = 5;
        public const byte CMD_RECALL_MIN = 6;
        public const byte CMD_STEPDOWN_AND_OFF = 7;
        public const byte CMD_ON_AND_STEPUP = 8;
        /// <summary>
        /// Scene recall codes are 16 plus the scene number, for scenes 0 to 15; for example, scene
        /// 5 is 21.
        /// </summary>
        public const byte CMD_GOTO_SCENE0 = 16 + 0;
        public const byte CMD_GOTO_SCENE1 = 16 + 1;
        public const byte CMD_GOTO_SCENE2 = 16 + 2;
        public const byte CMD_GOTO_SCENE3 = 16 + 3;
        public const byte CMD_GOTO_SCENE4 = 16 + 4;
        public const byte CMD_GOTO_SCENE5 = 16 + 5;
        public const byte CMD_GOTO_SCENE6 = 16 + 6;
        public const byte CMD_GOTO_SCENE7 = 16 + 7;
        public const byte CMD_GOTO_SCENE8 = 16 + 8;
        public const byte CMD_GOTO_SCENE9 = 16 + 9;
        public const byte CMD_GOTO_SCENE10 = 16 + 10;
        public const byte CMD_GOTO_SCENE11 = 16 + 11;
        public const byte CMD_GOTO_SCENE12 = 16 + 12;
        public const byte CMD_GOTO_SCENE13 = 16 + 13;
        public const byte CMD_GOTO_SCENE14 = 16 + 14;
        public const byte CMD_GOTO_SCENE15 = 16 + 15;

        /// <summary>
        /// Codes 32 through 128 form the range that DaliSend and DaliSendEx flag for sending twice
        /// when a command is addressed indirectly.
        /// </summary>
        public const byte CMD_RESET = 32;
        public const byte CMD_STORE_DTR = 33;	// Stored in Device
        public const byte CMD_STORE_MAX_LEVEL = 42;	// Stored in Device
        public const byte CMD_STORE_MIN_LEVEL = 43;	// Stored in Device
        public const byte CMD_STORE_SYSFAIL_LEVEL = 44;	// Stored in Device
        public const byte CMD_STORE_PWRON_LEVEL = 45;	// Stored in Device
        public const byte CMD_STORE_FADETIME = 46;	// Stored in Device
        public const byte CMD_STORE_FADERATE = 47;	// Stored in Device
        /// <summary>
        /// Store-scene, remove-from-scene, add-to-group and remove-from-group each use 16
        /// consecutive codes, from bases 64, 80, 96 and 112; for example, adding to group 3 is 96 +
        /// 3 = 99.
        /// </summary>
        public const byte CMD_STORE_SCENE0 = 64 + 0;		// Stored in Device
        public const byte CMD_STORE_SCENE1 = 64 + 1;
        public const byte CMD_STORE_SCENE2 = 64 + 2;
        public const byte CMD_STORE_SCENE3 = 64 + 3;
        public const byte CMD_STORE_SCENE4 = 64 + 4;
        public const byte CMD_STORE_SCENE5 = 64 + 5;
        public const byte CMD_STORE_SCENE6 = 64 + 6;
        public const byte CMD_STORE_SCENE7 = 64 + 7;
        public const byte CMD_STORE_SCENE8 = 64 + 8;
        public const byte CMD_STORE_SCENE9 = 64 + 9;
        public const byte CMD_STORE_SCENE10 = 64 + 10;
        public const byte CMD_STORE_SCENE11 = 64 + 11;
        public const byte CMD_STORE_SCENE12 = 64 + 12;
        public const byte CMD_STORE_SCENE13 = 64 + 13;
        public const byte CMD_STORE_SCENE14 = 64 + 14;
        public const byte CMD_STORE_SCENE15 = 64 + 15;
        public const byte CMD_REMOVE_FROM_SCENE0 = 80 + 0;
        public const byte CMD_REMOVE_FROM_SCENE1 = 80 + 1;
        public const byte CMD_REMOVE_FROM_SCENE2 = 80 + 2;
        public const byte CMD_REMOVE_FROM_SCENE3 = 80 + 3;
        public const byte CMD_REMOVE_FROM_SCENE4 = 80 + 4;
        public const byte CMD_REMOVE_FROM_SCENE5 = 80 + 5;
        public const byte CMD_REMOVE_FROM_SCENE6 = 80 + 6;
        public const byte CMD_REMOVE_FROM_SCENE7 = 80 + 7;
        public const byte CMD_REMOVE_FROM_SCENE8 = 80 + 8;
        public const byte CMD_REMOVE_FROM_SCENE9 = 80 + 9;
        public const byte CMD_REMOVE_FROM_SCENE10 = 80 + 10;
        public const byte CMD_REMOVE_FROM_SCENE11 = 80 + 11;
        public const byte CMD_REMOVE_FROM_SCENE12 = 80 + 12;
        public const byte CMD_REMOVE_FROM_SCENE13 = 80 + 13;
        public const byte CMD_REMOVE_FROM_SCENE14 = 80 + 14;
        public const byte CMD_REMOVE_FROM_SCENE15 = 80 + 15;
        public const byte CMD_ADD_TO_GROUP0 = 96 + 0;		// Stored in Device
        public const byte CMD_ADD_TO_GROUP1 = 96 + 1;
        public const byte CMD_ADD_TO_GROUP2 = 96 + 2;
        public const byte CMD_ADD_TO_GROUP3 = 96 + 3;
        public const byte CMD_ADD_TO_GROUP4 = 96 + 4;
        public const byte CMD_ADD_TO_GROUP5 = 96 + 5;
        public const byte CMD_ADD_TO_GROUP6 = 96 + 6;
        public const byte CMD_ADD_TO_GROUP7 = 96 + 7;
        public const byte CMD_ADD_TO_GROUP8 = 96 + 8;
        public const byte CMD_ADD_TO_GROUP9 = 96 + 9;
        public const byte CMD_ADD_TO_GROUP10 = 96 + 10;
        public const byte CMD_ADD_TO_GROUP11 = 96 + 11;
        public const byte CMD_ADD_TO_GROUP12 = 96 + 12;
        public const byte CMD_ADD_TO_GROUP13 = 96 + 13;
        public const byte CMD_ADD_TO_GROUP14 = 96 + 14;
        public const byte CMD_ADD_TO_GROUP15 = 96 + 15;
        public const byte CMD_REMOVE_FROM_GROUP0 = 112 + 0;
        public const byte CMD_REMOVE_FROM_GROUP1 = 112 + 1;
        public const byte CMD_REMOVE_FROM_GROUP2 = 112 + 2;
        public const byte CMD_REMOVE_FROM_GROUP3 = 112 + 3;
        public const byte CMD_REMOVE_FROM_GROUP4 = 112 + 4;
        public const byte CMD_REMOVE_FROM_GROUP5 = 112 + 5;
        public const byte CMD_REMOVE_FROM_GROUP6 = 112 + 6;
        public const byte CMD_REMOVE_FROM_GROUP7 = 112 + 7;
        public const byte CMD_REMOVE_FROM_GROUP8 = 112 + 8;
        public const byte CMD_REMOVE_FROM_GROUP9 = 112 + 9;
        public const byte CMD_REMOVE_FROM_GROUP10 = 112 + 10;
        public const byte CMD_REMOVE_FROM_GROUP11 = 112 + 11;
        public const byte CMD_REMOVE_FROM_GROUP12 = 112 + 12;
        public const byte CMD_REMOVE_FROM_GROUP13 = 112 + 13;
        public const byte CMD_REMOVE_FROM_GROUP14 = 112 + 14;
        public const byte CMD_REMOVE_FROM_GROUP15 = 112 + 15;

        public const byte CMD_STORE_SHORT_ADDR = 128;	// Stored in Device

        /// <summary>
        /// From 144 up to 253, an indirect DaliSend picks send configuration 131 instead of 163.
        /// </summary>
        public const byte CMD_QUERY_STATUS = 144;
        public const byte CMD_QUERY_BALLAST = 145;
        public const byte CMD_QUERY_LAMPFAILURE = 146;
        public const byte CMD_QUERY_LAMP_POWERON = 147;
        public const byte CMD_QUERY_LIMIT_ERROR = 148;
        public const byte CMD_QUERY_RESET_STATE = 149;
        public const byte CMD_QUERY_MISSING_SHORTADDR = 150; // responds!
        public const byte CMD_QUERY_VERSIONNUMBER = 151;
        public const byte CMD_QUERY_CONTENT_DTR = 152;
        public const byte CMD_QUERY_DEVICETYPE = 153;
        public const byte CMD_QUERY_PHYSICAL_MINIMUMLEVEL = 154;
        public const byte CMD_QUERY_POWER_FAILURE = 155;	// answYes/No	x

        public const byte CMD_QUERY_ACTUAL_LEVEL = 160;
        public const byte CMD_QUERY_MAX_LEVEL = 161;
        public const byte CMD_QUERY_MIN_LEVEL = 162;
        public const byte CMD_QUERY_POWERON_LEVEL = 163;
        public const byte CMD_QUERY_SYSFAILLEVEL = 164;
        public const byte CMD_QUERY_FADETIME_FADERATE = 165;
        /// <summary>
        /// Scene level queries are 176 plus the scene number, so they span 176 to 191.
        /// </summary>
        public const byte CMD_QUERY_SCENELEVEL0 = 176 + 0;		// Get Level of Scene x
        public const byte CMD_QUERY_SCENELEVEL1 = 176 + 1;
        public const byte CMD_QUERY_SCENELEVEL2 = 176 + 2;
        public const byte CMD_QUERY_SCENELEVEL3 = 176 + 3;
        public const byte CMD_QUERY_SCENELEVEL4 = 176 + 4;
        public const byte CMD_QUERY_SCENELEVEL5 = 176 + 5;
        public const byte CMD_QUERY_SCENELEVEL6 = 176 + 6;
        public const byte CMD_QUERY_SCENELEVEL7 = 176 + 7;
        public const byte CMD_QUERY_SCENELEVEL8 = 176 + 8;
        public const byte CMD_QUERY_SCENELEVEL9 = 176 + 9;
        public const byte CMD_QUERY_SCENELEVEL10 = 176 + 10;
        public const byte CMD_QUERY_SCENELEVEL11 = 176 + 11;
        public const byte CMD_QUERY_SCENELEVEL12 = 176 + 12;
        public const byte CMD_QUERY_SCENELEVEL13 = 176 + 13;
        public const byte CMD_QUERY_SCENELEVEL14 = 176 + 14;
        public const byte CMD_QUERY_SCENELEVEL15 = 176 + 15;
        public const byte CMD_QUERY_GROUPS0_7 = 192;
        public const byte CMD_QUERY_GROUPS8_15 = 193;
        public const byte CMD_QUERY_RANDOMADDRESS_H = 194;
        public const byte CMD_QUERY_RANDOMADDRESS_M = 195;
        public const byte CMD_QUERY_RANDOMADDRESS_L = 196;


        //Speical DALICommands
        public const byte CMD_TERMINATE = 0xa1;
        /// <summary>
        /// These special codes travel in the address byte: DaliSend with AT_COMMAND copies Addr
        /// unchanged into the address byte and sends Cmd as the data byte. INITIALISE and RANDOMISE
        /// get the repeat flag, and COMPARE, VERIFY_SHORT_ADDRESS and QUERY_SHORT_ADDRESS use
        /// configuration 131.
        /// </summary>
        public const byte CMD_INITIALISE = 0xa5;
        public const byte CMD_RANDOMISE = 0xa7;
        public const byte CMD_COMPARE = 0xa9;
        public const byte CMD_WITHDRAW = 0xab;
        public const byte CMD_SEARCHADDRH = 0xb1;
        public const byte CMD_SEARCHADDRM = 0xb3;
        public const byte CMD_SEARCHADDRL = 0xb5;
        public const byte CMD_PROGRAM_SHORT_ADDRESS = 0xb7;
        public const byte CMD_DATA_TRANSFER_REGISTER = 0xa3;
        public const byte CMD_VERIFY_SHORT_ADDRESS = 0xb9;
        public const byte CMD_QUERY_SHORT_ADDRESS = 0xbb;

        //Address types
        public const byte AT_COMMAND = 3;
        /// <summary>
        /// The address type decides how DaliSend forms the address byte: broadcast uses 254,
        /// ballast uses Addr*2 and group uses Addr*2+128, with 1 added for indirect sends.
        /// AT_COMMAND passes Addr through unchanged.
        /// </summary>
        public const byte AT_BALLAST = 2;
        public const byte AT_GROUP = 1;
        public const byte AT_BROADCAST = 0;

        /// <summary>
        /// Host name or address string passed to TcpClient.Connect; it starts empty, so it must be
        /// set before Open.
        /// </summary>
        private string m_IPAddress;
        /// <summary>
        /// Set to 1001 by the constructor, and nothing here changes it.
        /// </summary>
        private short m_Port;
        /// <summary>
        /// License-file reader, used only between OpenTextToFile and CloseTextToFile during
        /// Validate.
        /// </summary>
        private StreamReader m_Reader;
        private NetworkStream netStream;
        private TcpClient tcpClient;
        /// <summary>
        /// Single reply buffer shared by every send: SendMsg clears and fills it, the parsers read
        /// fixed offsets from it, and the drain loops overwrite it.
        /// </summary>
        private byte[] m_In;
        /// <summary>
        /// Time the last packet arrived, set by SendMsg and WriteMsg and compared by ClockTick; it
        /// starts as DateTime.MinValue.
        /// </summary>
        private DateTime m_DataIn;
        /// <summary>
        /// When true, DaliSend and DaliSendEx forward to m_DALI232 instead of writing to the TCP
        /// stream.
        /// </summary>
        private bool m_232;
        /// <summary>
        /// Result of the license check, computed once in the constructor.
        /// </summary>
        private bool m_Validate;
        /// <summary>
        /// Single digit written into DaliSend frames. A value above 9 makes the frame one character
        /// too long for its 23-byte buffer, so the copy throws and the send returns 0. Restore and
        /// Backup add 64 to the ballast number when this is 2.
        /// </summary>
        private byte m_Loop;

        /// <summary>
        /// Object that receives DaliSend and DaliSendEx calls while SerialPort is true.
        /// </summary>
        public DaliComm.Dali232 m_DALI232;

        /// <summary>
        /// Construction runs Validate, which enumerates network adapters through WMI and reads
        /// DaliMon.lic from the current directory; it does not connect.
        /// </summary>
        public DaliSocket()
        {
            m_Validate = Validate();
            m_IPAddress = string.Empty;
            m_Port = 1001;
            m_In = new byte[120];
        }

        /// <summary>
        /// Reroutes only DaliSend and DaliSendEx; every other method still uses the TCP stream.
        /// </summary>
        public bool SerialPort
        {
            get { return m_232; }
            set { m_232 = value; }
        }

        public DaliComm.Dali232 DALI232
        {
            get { return m_DALI232; }
            set { m_DALI232 = value; }
        }

        /// <summary>
        /// MemberwiseClone makes a shallow copy, so the copy shares the TcpClient, the
        /// NetworkStream and the m_In buffer; closing or sending on one affects the other.
        /// </summary>
        public object Clone()
        {
            return MemberwiseClone();
        }

        /// <summary>
        /// Fixed at construction, so a license file added later is not seen by an existing
        /// instance.
        /// </summary>
        public bool Licensed
        {
            get { return m_Validate; }
        }

        /// <summary>
        /// Read only by Open, so a new value takes effect at the next Open.
        /// </summary>
        public string IPAddress
        {
            get { return m_IPAddress; }
            set { m_IPAddress = value; }
        }

        public byte Loop
        {
            get { return m_Loop; }
            set { m_Loop = value; }
        }

        /// <summary>
        /// TcpClient.Connected reflects the socket state as of the last I/O, so a link dropped by
        /// the peer can still report true until a read or write fails.
        /// </summary>
        public bool IsOpen()
        {
            try
            {
                if (tcpClient == null || !tcpClient.Connected)
                    return false;
                else
                    return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

        /// <summary>
        /// Each call creates a new TcpClient and stream in place of the previous ones. Connect
        /// blocks until it connects or throws, and any exception is printed to the console with
        /// false returned. The stream is kept only when it can both read and write.
        /// </summary>
        public bool Open()
        {
            bool ret = false;
            try
            {
                tcpClient = new TcpClient();
                tcpClient.Connect(m_IPAddress, m_Port);
                netStream = tcpClient.GetStream();
                if (netStream.CanWrite && netStream.CanRead)
                {
                    ret = true;
                }
                else
                {
                    // A stream lacking either direction closes the client, and ret stays false.
                    if (!netStream.CanRead)
                    {
                        System.Console.WriteLine("cannot not write data to this stream");
                        tcpClient.Close();
                    }
                    else if (!netStream.CanWrite)
                    {
                        System.Console.WriteLine("cannot read data from this stream");
                        tcpClient.Close();
                    }
                }

            }
            catch (Exception ex)
            {
                System.Console.WriteLine(ex.ToString());
            }

            return ret;
        }

        /// <summary>
        /// Exceptions are swallowed, so calling this when Open never ran, or twice, just returns.
        /// </summary>
        public void Close()
        {
            try
            {
                tcpClient.GetStream().Close();
                tcpClient.Close();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Sends command 048 with a three-digit data field holding the 1-based ballast number,
        /// offset by 64 on loop 2. For example, Ballast 5 with m_Loop 2 gives 6 + 64 = 70, so
        /// "$000048003070" is sent, followed by "00*". Returns 1 whenever no exception occurs,
        /// reply or not.
        /// </summary>
        public byte Restore(int Ballast)
        {
            byte[] btMsg;
            string szCmd;
            int i;
            char c;

            try
            {
                Ballast++;
                if (m_Loop == 2)
                    Ballast = Ballast + 64;
                szCmd = "$000048003" + Ballast.ToString("000") + "00" + "*";
                btMsg = new byte[szCmd.Length];
                i = 0;

                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    // Convert.ToByte(char) yields the character code; a character above 255
                    // throws, and the catch returns 0.
                    btMsg[i++] = System.Convert.ToByte(c);

                }

                SendMsg(btMsg);

                // After SendMsg has taken its reply, the pause and the drain loop remove any late
                // bytes from the stream. Otherwise the next SendMsg would read them as its own
                // answer. The drain overwrites m_In.
                System.Threading.Thread.Sleep(1000);

                while (netStream.DataAvailable)
                {
                    netStream.Read(m_In, 0, m_In.Length);
                }
                return (1);
            }
            catch
            {
                return (0);
            }
        }

        /// <summary>
        /// Uses the same frame layout as Restore with command 047, but drains pending data at once,
        /// without the one-second pause.
        /// </summary>
        public byte Backup(int Ballast)
        {
            byte[] btMsg;
            string szCmd;
            int i;
            char c;

            try
            {
                Ballast++;
                if (m_Loop == 2)
                    Ballast = Ballast + 64;
                szCmd = "$000047003" + Ballast.ToString("000") + "00" + "*";
                btMsg = new byte[szCmd.Length];
                i = 0;

                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    btMsg[i++] = System.Convert.ToByte(c);

                }

                SendMsg(btMsg);
                while (netStream.DataAvailable)
                {
                    netStream.Read(m_In, 0, m_In.Length);
                }

                return (1);

            }
            catch
            {
                return (0);
            }
        }


        /// <summary>
        /// Sends node "001" and a 1 or 0 flag as four data characters. For example, controller 7 in
        /// run mode gives "$007001004" + "0011" + "00*", 17 characters. The whole 22-byte buffer is
        /// written, so five zero bytes follow the '*'. Errors are ignored and nothing is returned.
        /// </summary>
        public void SystemCmd_RunMode(int nCountollerID, bool bRunMode)
        {
            byte[] btMsg = new byte[22];
            string szOut;	// Out string
            int i = 0;
            string szNodeID;
            string szCmd;
            string szData;
            string szEnable;
            string szLen;
            char c;

            szCmd = "001";
            szNodeID = "001";


            if (bRunMode == true)
                szEnable = "1";
            else
                szEnable = "0";

            szData = szNodeID + szEnable;
            // The length field counts the data characters, which is always 4 here.
            szLen = szData.Length.ToString("000");

            szOut = "$" + nCountollerID.ToString("000") + szCmd + szLen + szData + "00" + "*";

            try
            {
                i = 0;
                foreach (char chrTemp in szOut)
                {
                    c = chrTemp;		// Get Hex output
                    btMsg[i++] = System.Convert.ToByte(c);

                }
                SendMsg(btMsg);
            }
            catch
            {
            } // just try to send it down



        }

        /// <summary>
        /// Builds the same frame as SystemCmd_RunMode, with node "003" carrying the flag.
        /// </summary>
        public void SystemCmd_Trace(int nCountollerID, bool bTrace)
        {
            byte[] btMsg = new byte[22];
            string szOut;	// Out string
            int i = 0;
            string szNodeID;
            string szCmd;
            string szData;
            string szEnable;
            string szLen;
            char c;

            szCmd = "001";
            szNodeID = "003";


            if (bTrace == true)
                szEnable = "1";
            else
                szEnable = "0";

            szData = szNodeID + szEnable;
            szLen = szData.Length.ToString("000");

            szOut = "$" + nCountollerID.ToString("000") + szCmd + szLen + szData + "00" + "*";

            try
            {
                i = 0;
                foreach (char chrTemp in szOut)
                {
                    c = chrTemp;		// Get Hex output
                    btMsg[i++] = System.Convert.ToByte(c);

                }
                SendMsg(btMsg);
            }
            catch
            {
            } // just try to send it down
        }

        /// <summary>
        /// The software field is read at offset 17 when byte 16 is a space, otherwise at offset 28,
        /// and the ROM field is read from offsets 36 to 44. Both are returned, trimmed and joined
        /// by a space; no reply gives an empty string.
        /// </summary>
        public string SystemCmd_Version(int nCountollerID)
        {
            byte[] btMsg = new byte[22];
            string szOut;	// Out string
            int j;
            int i = 0;
            int nStart, nEnd;
            string szNodeID;
            string szCmd, szLen;
            string sHardWare = String.Empty;
            string sSoftWare = String.Empty;
            string sROM = String.Empty;
            char c;

            szCmd = "001";
            szNodeID = "002";

            szLen = szNodeID.Length.ToString("000");

            // The frame is "$", controller, "001", "003", "002", "00*": 16 characters in a 22-byte
            // buffer.
            szOut = "$" + nCountollerID.ToString("000") + szCmd + szLen + szNodeID + "00" + "*";

            try
            {
                i = 0;
                foreach (char chrTemp in szOut)
                {
                    c = chrTemp;		// Get Hex output
                    btMsg[i++] = System.Convert.ToByte(c);

                }
                if (SendMsg(btMsg))
                {
                    if (m_In.Length > 0)
                    {
                        if (m_In[16] == 0x20)
                        {
                            nStart = 17;
                            nEnd = nStart + 8;
                        }
                        else
                        {
                            nStart = 28;
                            nEnd = nStart + 8;
                        }

                        for (j = nStart; j < nEnd; j++)
                        {
                            sSoftWare = sSoftWare + System.Convert.ToChar(m_In[j]);
                        }

                        for (j = 36; j < 36 + 9; j++)
                        {
                            sROM = sROM + System.Convert.ToChar(m_In[j]);
                        }

                        byte btLen = m_In[56];
                    }
                    else
                        return "";

                }
            }
            catch
            {
                return "";
            } // just try to send it down



            return (sSoftWare.Trim() + " " + sROM.Trim()).Trim();

        }


        /// <summary>
        /// Sends the same clock-read frame as ReadClock and drains the reply without parsing it.
        /// This happens only when the minutes part of the time since the last received data is 2 or
        /// more; any exception ends the call quietly.
        /// </summary>
        public void ClockTick()
        {
            byte[] btMsg;
            string szCmd;
            int i;
            char c;

            TimeSpan t1;


            t1 = System.DateTime.Now.Subtract(m_DataIn);

            // TimeSpan.Minutes is the minutes component, 0 to 59, not TotalMinutes.
            if (t1.Minutes < 2) return;

            try
            {
                szCmd = "$00000800000" + "*";
                btMsg = new byte[szCmd.Length];
                i = 0;

                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    btMsg[i++] = System.Convert.ToByte(c);

                }

                SendMsg(btMsg);

                while (netStream.DataAvailable)
                {
                    netStream.Read(m_In, 0, m_In.Length);
                }

            }
            catch
            {
                return;
            }
        }
        /// <summary>
        /// Sends the fixed frame for command 131 with no data, then drains extra data; returns 1
        /// unless an exception is thrown.
        /// </summary>
        public byte SendInit()
        {
            byte[] btMsg;
            string szCmd;
            int i;
            char c;
            try
            {
                szCmd = "$00013100000" + "*";
                btMsg = new byte[szCmd.Length];
                i = 0;

                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    btMsg[i++] = System.Convert.ToByte(c);

                }
                SendMsg(btMsg);
                while (netStream.DataAvailable)
                {
                    netStream.Read(m_In, 0, m_In.Length);
                }
                return (1);

            }
            catch
            {
                return (0);
            }
        }

        /// <summary>
        /// Packs one address/command pair into a hex-text frame. On any reply, btMsg gets the three
        /// bytes at m_In offsets 13 to 15 and the result is 1; otherwise the result is 0. In serial
        /// mode the call is forwarded, and btMsg is null with result 0 when no Dali232 object is
        /// set.
        /// </summary>
        public uint DaliSend(byte AddrType, byte Addr, bool Direct, byte Cmd, out byte[] btMsg)
        {
            byte[] btValues = new byte[23];
            byte btAddress;
            uint lReturn = 0;
            bool twice;
            byte sendcfg, btTemp;
            string szCmd;
            int i = 0;
            int j;
            char c;

            if (m_232)
            {
                lReturn = 0;
                btMsg = null;

                if (m_DALI232 != null)
                {
                    lReturn = m_DALI232.DaliSend(AddrType, Addr, Direct, Cmd, out btMsg);
                }
                return lReturn;
            }


            // Header: controller 000, command 130 and data length 010, which covers the loop
            // digit, four hex pairs and the repeat flag; the loop digit follows.
            szCmd = "$000130010" + m_Loop.ToString("0");
            btMsg = new byte[3];

            // address Byte
            if (AddrType == AT_COMMAND)
			{
				btAddress = Addr;
				// For AT_COMMAND, Addr is itself the special code and Cmd becomes its data byte;
				// Direct plays no part.
				if (CMD_COMPARE == Addr || CMD_QUERY_SHORT_ADDRESS == Addr || CMD_VERIFY_SHORT_ADDRESS == Addr)
                    sendcfg = 131;
				else sendcfg = 163;
				if (CMD_INITIALISE == Addr || CMD_RANDOMISE == Addr) twice = true;
                else twice = false;
			}
            else
			{
				// For example, ballast 5 indirect gives 5*2 + 1 = 11 (0x0B), group 3 direct gives
				// 6 + 128 = 134 (0x86), and broadcast indirect gives 255. Ballasts 0 to 63 stay
				// within 0 to 127, and groups 0 to 15 give 128 to 159.
				if (AddrType == AT_BROADCAST) 
                    btAddress = 254;
				else
					btAddress = (byte)(Addr*2);
				
				if (!Direct)
					btAddress++;

				if (AddrType == AT_GROUP) 
                    btAddress += 128;

				if (!Direct)
				{
                    // Indirect commands 32 to 128 and 224 to 240 set the repeat flag; direct sends
                    // never do.
                    if ((Cmd >= CMD_RESET && Cmd <= CMD_STORE_SHORT_ADDR) || (Cmd >= 224 && Cmd <= 240))
                        twice = true;
                    else 
                        twice = false;
				}
                else
                    twice = false;
				
				// Indirect commands 144 to 253 use configuration 131, and everything else uses
				// 163.
				if (!Direct && Cmd >= CMD_QUERY_STATUS && Cmd <= 253)
					sendcfg = 131;
				else 
                    sendcfg = 163;	// timeout

				// A broadcast whose Addr equals 0xa3 sends 0xa3 as the address byte instead of 254
				// or 255.
				if (AddrType == AT_BROADCAST && Addr == CMD_DATA_TRANSFER_REGISTER)
				{
					sendcfg = 163;	// timeout
					btAddress = CMD_DATA_TRANSFER_REGISTER;
				}
			}

            try
            {
                // The first seven bytes serve only to compute the check byte, the XOR of sendcfg,
                // three zeros, the address and the command. For example, 163 (0xA3), address 0x0B
                // and command 5 give 0xA3 ^ 0x0B ^ 0x05 = 0xAD. The copy loop below then
                // overwrites btValues with the frame text.
                btValues[0] = sendcfg;		// send config
                btValues[1] = 0;
                btValues[2] = 0;
                btValues[3] = 0;
                btValues[4] = btAddress;
                btValues[5] = Cmd;
                btTemp = 0;
                GetCrc(btValues, ref btTemp, 6);
                btValues[6] = btTemp;

                // Each byte is appended as two uppercase hex digits. With a one-digit loop number
                // the frame is exactly 23 characters and fills btValues.
                szCmd += sendcfg.ToString("X2");
                szCmd += btAddress.ToString("X2");
                szCmd += Cmd.ToString("X2");
                szCmd += btTemp.ToString("X2");

                if (twice == true)
                    szCmd += "1";
                else
                    szCmd += "0";
                szCmd += "00" + "*";
                i = 0;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    btValues[i++] = System.Convert.ToByte(c);

                }

                // If SendMsg returns false, btMsg keeps its three zero bytes and the result stays
                // 0.
                if (SendMsg(btValues))
                {
                    i = 13;
                    for (j = 0; j < 3; j++)
                    {
                        btMsg[j] = m_In[i++];
                    }

                    lReturn = 1;
                }

            }
            catch
            {
                lReturn = 0;
            }

            return lReturn;

        }


        /// <summary>
        /// Works like DaliSend except for the repeat rule on indirect commands. Codes 32 to 128 are
        /// always repeated, and bForceRepeat repeats any other indirect code. The 224 to 240 range
        /// is not repeated unless forced, and bForceRepeat has no effect on direct or AT_COMMAND
        /// sends.
        /// </summary>
        public uint DaliSendEx(byte AddrType, byte Addr, bool Direct, byte Cmd, bool bForceRepeat, out byte[] btMsg)
        {
            byte[] btValues = new byte[23];
            byte btAddress;
            uint lReturn = 0;
            bool twice;
            byte sendcfg, btTemp;
            string szCmd;
            int i = 0;
            int j;
            char c;

            if (m_232)
            {
                lReturn = 0;
                btMsg = null;

                if (m_DALI232 != null)
                {
                    lReturn = m_DALI232.DaliSendEx(AddrType, Addr, Direct, Cmd, bForceRepeat, out btMsg);
                }
                return lReturn;
            }


            szCmd = "$000130010" + m_Loop.ToString("0");
            btMsg = new byte[3];

            // address Byte
            if (AddrType == AT_COMMAND)
            {
                btAddress = Addr;
                if (CMD_COMPARE == Addr || CMD_QUERY_SHORT_ADDRESS == Addr || CMD_VERIFY_SHORT_ADDRESS == Addr)
                    sendcfg = 131;
                else sendcfg = 163;
                if (CMD_INITIALISE == Addr || CMD_RANDOMISE == Addr) twice = true;
                else twice = false;
            }
            else
            {
                if (AddrType == AT_BROADCAST)
                    btAddress = 254;
                else
                    btAddress = (byte)(Addr * 2);

                if (!Direct)
                    btAddress++;

                if (AddrType == AT_GROUP)
                    btAddress += 128;

                if (!Direct)
                {
                    if ((Cmd >= CMD_RESET && Cmd <= CMD_STORE_SHORT_ADDR) || bForceRepeat == true)
                        twice = true;
                    else
                        twice = false;
                }
                else
                    twice = false;

                if (!Direct && Cmd >= CMD_QUERY_STATUS && Cmd <= 253)
                    sendcfg = 131;
                else
                    sendcfg = 163;	// timeout

                if (AddrType == AT_BROADCAST && Addr == CMD_DATA_TRANSFER_REGISTER)
                {
                    sendcfg = 163;	// timeout
                    btAddress = CMD_DATA_TRANSFER_REGISTER;
                }
            }

            try
            {
                btValues[0] = sendcfg;		// send config
                btValues[1] = 0;
                btValues[2] = 0;
                btValues[3] = 0;
                btValues[4] = btAddress;
                btValues[5] = Cmd;
                btTemp = 0;
                GetCrc(btValues, ref btTemp, 6);
                btValues[6] = btTemp;

                szCmd += sendcfg.ToString("X2");
                szCmd += btAddress.ToString("X2");
                szCmd += Cmd.ToString("X2");
                szCmd += btTemp.ToString("X2");

                if (twice == true)
                    szCmd += "1";
                else
                    szCmd += "0";
                szCmd += "00" + "*";
                i = 0;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    btValues[i++] = System.Convert.ToByte(c);

                }

                if (SendMsg(btValues))
                {
                    i = 13;
                    for (j = 0; j < 3; j++)
                    {
                        btMsg[j] = m_In[i++];
                    }

                    lReturn = 1;
                }

            }
            catch
            {
                lReturn = 0;
            }

            return lReturn;

        }

        /// <summary>
        /// Follows DaliSend's choice of configuration 131. For AT_COMMAND, only COMPARE,
        /// VERIFY_SHORT_ADDRESS and QUERY_SHORT_ADDRESS expect an answer; for other types, any code
        /// of 144 or above does. Unlike DaliSend, it ignores Direct and has no upper bound of 253.
        /// </summary>
        public bool ExpectResult(byte addressType, byte cmd)
        {
            bool bReturn = true;
            if (addressType == AT_COMMAND)
            {
                switch (cmd)
                {
                    case CMD_COMPARE:
                    case CMD_VERIFY_SHORT_ADDRESS:
                    case CMD_QUERY_SHORT_ADDRESS:
                        break;
                    default:
                        bReturn = false;
                        break;
                }
            }
            else
            {
                if (cmd < CMD_QUERY_STATUS)
                    bReturn = false;
            }
            return bReturn;
        }

        /// <summary>
        /// Sends command 041 with nine data characters: Addr as three decimal digits, then Flags,
        /// PartID and DeviceID as two hex digits each, which fills the 22-byte buffer exactly. For
        /// example, Addr 12 with Flags 0x81 starts the data with "01281". Returns 1 unless an
        /// exception occurs; a missing reply is not reported.
        /// </summary>
        public uint PrimePoint(byte Addr, byte Flags, byte PartID, byte DeviceID)
        {
            byte[] byteOut = new byte[22];
            uint lReturn = 1;
            string szCmd;
            int i = 0;
            szCmd = "$000041009";


            try
            {
                szCmd = szCmd + Addr.ToString("000");
                szCmd += Flags.ToString("X2");
                szCmd += PartID.ToString("X2");
                szCmd += DeviceID.ToString("X2");

                szCmd += "00" + "*";
                i = 0;
                char c;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    byteOut[i++] = System.Convert.ToByte(c);

                }
                SendMsg(byteOut);
            }
            catch
            {
                lReturn = 0;
            }
            return lReturn;

        }

        /// <summary>
        /// Sends command 125 with a fixed length field of 019: Addr as three digits, then Areas as
        /// given. The 33-byte buffer holds at most 17 characters of Areas; longer text throws
        /// during the copy and returns 0. A missing reply also returns 0.
        /// </summary>
        public uint PrimeArea(byte Addr, string Areas) // v4  19 123 + (7bytes*8)
        {
            byte[] byteOut = new byte[33];	// upper limit
            uint lReturn = 1;
            string szCmd;
            int i = 0;
            szCmd = "$000125019";


            try
            {
                szCmd = szCmd + Addr.ToString("000");
                szCmd = szCmd + Areas;
                szCmd += "00" + "*";
                i = 0;
                char c;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    byteOut[i++] = System.Convert.ToByte(c);

                }
                if (!SendMsg(byteOut))
                    lReturn = 0;
            }
            catch
            {
                lReturn = 0;
            }
            return lReturn;

        }

        /// <summary>
        /// Sends command 153 with length field 167: Addr as three decimal digits, Count and Flags
        /// as two hex digits each, then Values as given. Values can run to 180 characters in the
        /// 200-byte buffer. Unused bytes are sent as zeros, and the reply is not checked.
        /// </summary>
        public uint PrimeList(byte Addr, byte Count, byte Flags, string Values) // v4  16 159 + (countofbytes*8)
        {
            byte[] byteOut = new byte[200];
            uint lReturn = 1;
            string szCmd;
            int i = 0;
            szCmd = "$000153167";


            try
            {
                szCmd = szCmd + Addr.ToString("000");
                szCmd += Count.ToString("X2");
                szCmd += Flags.ToString("X2");
                szCmd = szCmd + Values;
                szCmd += "00" + "*";
                i = 0;
                char c;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    byteOut[i++] = System.Convert.ToByte(c);

                }
                SendMsg(byteOut);
            }
            catch
            {
                lReturn = 0;
            }
            return lReturn;

        }

        /// <summary>
        /// Sends command 091 with length field 067: ID as three digits, then Steps. Steps can run
        /// to 65 characters in the 81-byte buffer before the copy throws and 0 is returned.
        /// </summary>
        public uint PrimeSeq(byte ID, string Steps) // lNumber of Steps 64 4 + (steps*8)
        {
            byte[] byteOut = new byte[81];	// upper limit
            uint lReturn = 1;
            string szCmd;
            int i = 0;
            szCmd = "$000091067";


            try
            {
                szCmd = szCmd + ID.ToString("000");
                szCmd = szCmd + Steps;
                szCmd += "00" + "*";
                i = 0;
                char c;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    byteOut[i++] = System.Convert.ToByte(c);

                }
                SendMsg(byteOut);
            }
            catch
            {
                lReturn = 0;
            }
            return lReturn;
        }

        /// <summary>
        /// Sends command 071 with twelve data characters: ID as three digits, bEnabled unpadded,
        /// then Year, Month, Day and Days as two decimal digits each. For example, ID 4, enabled 1,
        /// 24/3/15 for 2 days gives "004124031502". The frame fills 25 bytes exactly, so a bEnabled
        /// of 10 or more, or Year, Month, Day or Days above 99, overflows; the catch prints the
        /// stack trace and returns 0.
        /// </summary>
        public uint PrimeHolidays(byte ID, byte bEnabled, byte Year, byte Month, byte Day, byte Days)
        {
            byte[] byteOut = new byte[25];	// upper limit
            uint lReturn = 1;
            string szCmd;
            int i = 0;
            szCmd = "$000071012";


            try
            {

                szCmd = szCmd + ID.ToString("000");
                szCmd = szCmd + bEnabled.ToString();
                szCmd = szCmd + Year.ToString("00");
                szCmd = szCmd + Month.ToString("00");
                szCmd = szCmd + Day.ToString("00");
                szCmd = szCmd + Days.ToString("00");
                szCmd += "00" + "*";
                i = 0;
                char c;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    byteOut[i++] = System.Convert.ToByte(c);

                }
                SendMsg(byteOut);
            }
            catch (Exception foo)
            {
                lReturn = 0;
                Console.WriteLine(foo.StackTrace);
            }
            return lReturn;
        }

        /// <summary>
        /// Time, End and Period are each written as five hex digits, so values up to 0xFFFFF fit. A
        /// larger value adds digits and throws once the 45-byte buffer fills. Without a reply the
        /// result is 0.
        /// </summary>
        public uint PrimeTimers(byte ID, byte bEnabled, byte Year, byte Month, byte Day, byte Days, byte Mask, long Time, byte Type, long End, long Period)
        {
            byte[] byteOut = new byte[45];	// upper limit
            uint lReturn = 1;
            string szCmd;
            int i = 0;
            // Command 061 with a 31-character data field; at normal field widths the frame is 44
            // characters, one short of the buffer.
            szCmd = "$000061031";


            try
            {
                szCmd = szCmd + ID.ToString("000");
                szCmd = szCmd + bEnabled.ToString();
                szCmd = szCmd + Year.ToString("00");
                szCmd = szCmd + Month.ToString("00");
                szCmd = szCmd + Day.ToString("00");
                szCmd = szCmd + Days.ToString("00");
                szCmd = szCmd + "0";
                szCmd = szCmd + Mask.ToString("X2");
                // X5 pads to five hex digits; for example, Time 3600 becomes "00E10".
                szCmd = szCmd + Time.ToString("X5");
                szCmd = szCmd + Type.ToString("0");
                szCmd = szCmd + End.ToString("X5");
                szCmd = szCmd + Period.ToString("X5");
                szCmd += "00" + "*";
                i = 0;
                char c;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    byteOut[i++] = System.Convert.ToByte(c);

                }
                if (!SendMsg(byteOut))
                {
                    lReturn = 0;
                }
            }
            catch
            {
                lReturn = 0;
            }
            return lReturn;
        }

        /// <summary>
        /// Takes its own 0-based loop number rather than m_Loop and sends it 1-based as one digit.
        /// Loop 0 sends "$0000450011" + "00*", filling the 14-byte buffer. A Loop of 9 or more
        /// gives two digits, which throws and returns 0.
        /// </summary>
        public uint ClearPoints(int Loop)
        {
            byte[] byteOut = new byte[14];
            uint lReturn = 1;
            string szCmd;
            int i = 0;
            Loop++;
            szCmd = "$000045001" + Loop.ToString("0") + "00" + "*";
            try
            {
                i = 0;
                char c;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    byteOut[i++] = System.Convert.ToByte(c);

                }
                SendMsg(byteOut);
            }
            catch
            {
                lReturn = 0;
            }
            return lReturn;

        }
        /// <summary>
        /// Sends the clock-read frame (command 008, no data) and decodes eight two-digit decimal
        /// fields from reply offsets 12 to 27. The order is Year, Month, Day, Hour, Min, Sec,
        /// Standard, Flags, and every output stays 0 when false is returned.
        /// </summary>
        public bool ReadClock(out byte Year, out byte Month, out byte Day, out byte Hour, out byte Min, out byte Sec, out byte Standard, out byte Flags)
        {
            byte[] byteOut = new byte[14];
            bool lReturn = false;
            string szCmd;
            int i = 0;
            Year = 0;
            Month = 0;
            Day = 0;
            Hour = 0;
            Min = 0;
            Sec = 0;
            Standard = 0;
            Flags = 0;
            szCmd = "$00000800000" + "*";
            try
            {
                i = 0;
                char c;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    byteOut[i++] = System.Convert.ToByte(c);

                }
                if (SendMsg(byteOut) && m_In.Length >= 27)
                {
                    // For example, reply characters '2' and '4' at offsets 12 and 13 give Year 24.
                    i = 12;
                    Year = ExtractNumber(m_In, i);
                    i += 2;
                    Month = ExtractNumber(m_In, i);
                    i += 2;
                    Day = ExtractNumber(m_In, i);
                    i += 2;
                    Hour = ExtractNumber(m_In, i);
                    i += 2;
                    Min = ExtractNumber(m_In, i);
                    i += 2;
                    Sec = ExtractNumber(m_In, i);
                    i += 2;
                    Standard = ExtractNumber(m_In, i);
                    i += 2;
                    Flags = ExtractNumber(m_In, i);
                    i += 2;
                    lReturn = true;
                }
            }
            catch
            {
                lReturn = false;
            }
            return lReturn;
        }

        /// <summary>
        /// Points are 0-based, while banks of 16 are requested 1-based. Point 37 gives bank 37/16 =
        /// 2 and position 37 - 32 = 5, so it reads characters from 5*6 = 30 and requests bank 3.
        /// Each entry is six hex characters: comms, status, level. On failure the outputs are Comms
        /// 1, Status 0, Level 255, and Substring or byte.Parse errors propagate to the caller.
        /// </summary>
        public bool ReadPoint(int Point, out byte Comms, out byte Status, out byte Level)
        {
            int nBank;
            int nPos;
            string szStatus;
            string szData;
            bool lReturn = false;
            Comms = 0x01;
            Status = 0;
            Level = 0xff;
            nBank = Point / 16;
            nPos = Point - (nBank * 16);
            nPos = nPos * 6;
            nBank++;

            if (ReadPoints(nBank, out szStatus))
            {

                szData = szStatus.Substring(nPos, 6);
                Comms = byte.Parse(szData.Substring(0, 2), System.Globalization.NumberStyles.HexNumber);
                Status = byte.Parse(szData.Substring(2, 2), System.Globalization.NumberStyles.HexNumber);
                Level = byte.Parse(szData.Substring(4, 2), System.Globalization.NumberStyles.HexNumber);
                lReturn = true;
            }

            return lReturn;
        }

        /// <summary>
        /// Passes nBank unchanged, so the caller gives the 1-based bank, unlike ReadPoint. All 16
        /// six-character entries are parsed, and parse errors propagate. The arrays are allocated
        /// even on failure and then hold zeros.
        /// </summary>
        public bool ReadBank(int nBank, out byte[] Comms, out byte[] Status, out byte[] Level)
        {
            int nPos;
            string szStatus;
            string szData;
            bool lReturn = false;

            Comms = new byte[16];
            Status = new byte[16];
            Level = new byte[16];

            if (ReadPoints(nBank, out szStatus))
            {
                for (nPos = 0; nPos < 16; nPos++)
                {
                    szData = szStatus.Substring(nPos * 6, 6);
                    Comms[nPos] = byte.Parse(szData.Substring(0, 2), System.Globalization.NumberStyles.HexNumber);
                    Status[nPos] = byte.Parse(szData.Substring(2, 2), System.Globalization.NumberStyles.HexNumber);
                    Level[nPos] = byte.Parse(szData.Substring(4, 2), System.Globalization.NumberStyles.HexNumber);
                }
                lReturn = true;
            }

            return lReturn;
        }

        /// <summary>
        /// Sends command 044 with the bank as three digits. On a reply, the 96 characters at
        /// offsets 15 to 110 (16 points of 6 characters) are returned as text. The whole 120-byte
        /// buffer is written, so zero bytes follow the 16-character frame.
        /// </summary>
        public bool ReadPoints(int nBank, out string sData)
        {
            byte[] byteOut = new byte[120];
            bool lReturn = false;
            string szCmd;
            int i = 0;
            szCmd = "$000044003" + nBank.ToString("000") + "00" + "*";
            sData = string.Empty;
            try
            {
                i = 0;
                char c;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    byteOut[i++] = System.Convert.ToByte(c);

                }

                if (SendMsg(byteOut))
                {
                    if (m_In.Length >= 96)
                    {
                        for (i = 15; i < 111; i++)
                        {
                            sData = sData + System.Convert.ToChar(m_In[i]);
                        }
                    }
                    lReturn = true;
                }
            }
            catch
            {
                lReturn = false;
            }
            return lReturn;
        }

        /// <summary>
        /// Sends command 126. The 64 characters at reply offsets 15 to 78 are split into 16
        /// four-character entries, each passed to GroupInfo.Prime. Any exception, including one
        /// from Prime, gives false, leaving earlier entries set and later ones null.
        /// </summary>
        public bool ReadGroups(int nBank, out GroupInfo[] Groups)
        {
            byte[] byteOut = new byte[120];
            bool lReturn = false;
            string szCmd;
            string szBuffer;
            string sGroup;
            int i = 0;
            int nPos;
            Groups = new GroupInfo[16];

            szCmd = "$000126003" + nBank.ToString("000") + "00" + "*";
            szBuffer = string.Empty;
            try
            {
                i = 0;
                char c;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    byteOut[i++] = System.Convert.ToByte(c);

                }

                if (SendMsg(byteOut))
                {
                    if (m_In.Length >= 79)
                    {
                        for (i = 15; i < 79; i++)
                        {
                            szBuffer = szBuffer + System.Convert.ToChar(m_In[i]);
                        }
                    }
                    i = 0;
                    for (nPos = 0; nPos < 16; nPos++)
                    {
                        i = nPos * 4;
                        // Entry n starts at character n*4; for example, entry 3 starts at 12.
                        sGroup = szBuffer.Substring(i, 4);
                        Groups[nPos] = new GroupInfo();
                        Groups[nPos].Prime(sGroup);
                    }
                    lReturn = true;
                }
            }
            catch
            {
                lReturn = false;
            }
            return lReturn;
        }

        /// <summary>
        /// Sends command 042. Reply offsets 15 to 94 hold 16 five-digit hex counts; for example,
        /// "0012C" parses to 300. A short reply leaves zero bytes that fail long.Parse, and the
        /// catch returns false.
        /// </summary>
        public bool ReadLampHours(int nBank, out long[] lHours)
        {
            byte[] byteOut = new byte[97];
            bool lReturn = false;
            string szCmd;
            string szBuffer;
            string sTemp;
            int i = 0;
            int nPos;
            lHours = new long[16];

            szCmd = "$000042003" + nBank.ToString("000") + "00" + "*";
            szBuffer = string.Empty;
            try
            {
                i = 0;
                char c;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    byteOut[i++] = System.Convert.ToByte(c);

                }

                if (SendMsg(byteOut))
                {
                    if (m_In.Length >= 90)
                    {
                        for (i = 15; i < 95; i++)
                        {
                            szBuffer = szBuffer + System.Convert.ToChar(m_In[i]);
                        }
                    }
                    i = 0;
                    for (nPos = 0; nPos < 16; nPos++)
                    {
                        i = nPos * 5;
                        sTemp = szBuffer.Substring(i, 5);
                        lHours[nPos] = long.Parse(sTemp, System.Globalization.NumberStyles.HexNumber);
                    }
                    lReturn = true;
                }
            }
            catch
            {
                lReturn = false;
            }
            return lReturn;
        }

        //Direct access to the DALI Commands
        public bool ReadDaliMemory(byte bytAddress, int nBank, int Location, out byte btValue)
        {
            // Makes three sends in order: Location through the AT_COMMAND data-transfer path,
            // nBank through special code 0xc3, then code 0xc5 to the ballast indirectly (address
            // bytAddress*2+1, configuration 131, no repeat). A negative Location or nBank skips
            // that step. The first two results are not checked, and the value returned is the
            // middle reply byte.
            bool bReturn = false;

            btValue = 0;
            try
            {
                byte[] bytVal;

                //Select DTR

                if (Location >= 0)
                    DaliSend(AT_COMMAND, CMD_DATA_TRANSFER_REGISTER, true, (byte)Location, out bytVal);

                //Select DTR1
                if (nBank >= 0)
                    DaliSend(AT_COMMAND, 0xc3, true, (byte)nBank, out bytVal);

                if (DaliSend(AT_BALLAST, bytAddress, false, 0xc5, out bytVal) == 1)
                {
                    bReturn = true;
                    btValue = bytVal[1];
                }
                else
                    bReturn = false;
            }
            catch
            {
                bReturn = false;
            }
            return bReturn;
        }
        /// <summary>
        /// Turns two ASCII decimal digits into a byte by subtracting '0' (48) from each; '2','4'
        /// gives 2*10 + 4 = 24. The bytes are not checked to be digits, so other characters give
        /// wrapped byte values.
        /// </summary>
        private byte ExtractNumber(byte[] byteString, int nPos)
        {
            byte byteVal;
            byteVal = (byte)((byteString[nPos] - 48) * 10);
            byteVal += (byte)(byteString[nPos + 1] - 48);
            return byteVal;
        }

        /// <summary>
        /// ASCII encoding turns any non-ASCII character into '?' before sending.
        /// </summary>
        public bool SendMsg(string message)
        {
            byte[] byteMsg = Encoding.ASCII.GetBytes(message);
            return SendMsg(byteMsg);
        }

        /// <summary>
        /// Writes the frame, then polls until the gateway starts answering or about ten seconds
        /// pass. On each packet it waits 50 ms and reads it into m_In, until the "*" that ends the
        /// reply, so a reply split across packets is read whole; one longer than 120 bytes is only
        /// partly captured. m_In is cleared first, so bytes past the end of a short reply read as
        /// 0, not as an older answer. An exception closes both the
        /// stream and the client, after which IsOpen reports false and Open must be called again.
        /// </summary>
        public bool SendMsg(byte[] byteMsg)
        {
            TimeSpan t1;
            DateTime t2;
            bool bRet = false;
            bool bWaiting = true;

            t2 = System.DateTime.Now;
            int nRead = 0;
            Array.Clear(m_In, 0, m_In.Length);

            try
            {
                netStream.Write(byteMsg, 0, byteMsg.Length);

                while (bWaiting)
                {
                    if (netStream.DataAvailable)
                    {
                        System.Threading.Thread.Sleep(50);
                        // Each read appends after the bytes already received, so a reply split
                        // across packets is joined. The room left shrinks to zero at 120 bytes.
                        nRead += netStream.Read(m_In, nRead, m_In.Length - nRead);
                        // Updates the time that ClockTick measures from.
                        m_DataIn = System.DateTime.Now;
                        bWaiting = m_In[nRead - 1] != '*' && nRead < m_In.Length;
                        // Any received byte makes the result true, even if the '*' never arrives
                        // before the timeout.
                        bRet = true;
                    }

                    t1 = System.DateTime.Now.Subtract(t2);
                    if (t1.Seconds > 10)
                    {
                        bWaiting = false;
                    }
                }
            }
            catch (Exception oErr)
            {
                try
                {
                    netStream.Close();
                    tcpClient.Close();
                }
                catch (Exception deErr)
                {
                }
            }
            return bRet;
        }

        //copy of SendMsg with shorter timeout
        public bool WriteMsg(byte[] byteMsg, out byte[] byteOut)
        {
            // Does one Read once data appears, without looking for the end marker, and returns a
            // copy of the whole 120-byte m_In. m_In is not cleared first, so bytes past this reply
            // keep what earlier calls left there. It stops waiting once the seconds part of the
            // elapsed time exceeds 3. Unlike SendMsg, no reply also closes the stream and client,
            // so Open is needed again.
            TimeSpan t1;
            DateTime t2;
            bool bRet = false;
            bool bWaiting = true;
            byteOut = null;
            t2 = System.DateTime.Now;

            try
            {
                netStream.Write(byteMsg, 0, byteMsg.Length);

                while (bWaiting)
                {
                    if (netStream.DataAvailable)
                    {
                        System.Threading.Thread.Sleep(50);
                        netStream.Read(m_In, 0, m_In.Length);
                        byteOut = (byte[])m_In.Clone();
                        m_DataIn = System.DateTime.Now;
                        bWaiting = false;
                        bRet = true;
                    }

                    t1 = System.DateTime.Now.Subtract(t2);
                    if (t1.Seconds > 3)
                    {
                        bWaiting = false;
                    }
                }
            }
            catch
            {
                bRet = false;
            }

            try
            {
                if (!bRet)
                    netStream.Close();
            }
            catch (Exception deErr)
            { }

            try
            {
                if (!bRet)
                    tcpClient.Close();
            }
            catch (Exception deErr)
            { }

            return bRet;
        }

        /// <summary>
        /// XOR of the first nLen bytes, starting from 0, so equal bytes cancel in pairs; an nLen
        /// beyond the array length throws.
        /// </summary>
        public void GetCrc(byte[] szString, ref byte cCRC, int nLen)
        {
            int j;

            byte btm = 0;

            for (j = 0; j < nLen; j++)
            {
                btm = (byte)(btm ^ szString[j]);
            }
            cCRC = btm;
        }

        /// <summary>
        /// Queries WMI's Win32_NetworkAdapterConfiguration and keeps the MacAddress of the first
        /// instance, in enumeration order, whose IPEnabled is true. Colons are removed, leaving 12
        /// hex digits, and every instance is disposed.
        /// </summary>
        private string GetMACAddress()
        {
            ManagementClass mc = new ManagementClass("Win32_NetworkAdapterConfiguration");
            ManagementObjectCollection moc = mc.GetInstances();
            string MACAddress = string.Empty;
            foreach (ManagementObject mo in moc)
            {
                if (MACAddress == string.Empty)  // only return MAC Address from first card
                {
                    if ((bool)mo["IPEnabled"] == true) MACAddress = mo["MacAddress"].ToString();
                }
                mo.Dispose();
            }
            MACAddress = MACAddress.Replace(":", "");
            return MACAddress;
        }

        /// <summary>
        /// Reads the first line of DaliMon.lic from the current directory and compares its first 12
        /// characters with a code derived from the adapter address. Each address byte is XORed into
        /// a running value that starts at 0x37, and each result is appended as two uppercase hex
        /// digits. For example, bytes 0x12 and 0x34 give 0x25, then 0x25 ^ 0x34 = 0x11, so the code
        /// starts "2511". The comparison is case-sensitive.
        /// </summary>
        private bool Validate()
        {
            byte[] byteMac = new byte[6];
            int i, j;
            int nPos = 0;
            string sMacID;
            string szMAC;
            string sValidate, sKey;

            try
            {
                szMAC = GetMACAddress();
                OpenTextToFile("DaliMon.lic");
                // A missing file leaves m_Reader null, so ReadKey returns an empty string and the
                // length test fails. An empty file makes ReadLine return null, and sKey.Length
                // then throws into the catch.
                sKey = ReadKey();
                CloseTextToFile();
                if (sKey.Length < 12) return false;
            }
            catch
            {
                return false;
            }

            // An address shorter than 12 characters fails before any hex parsing.
            if (szMAC.Length < 12) return false;

            sValidate = String.Empty;
            i = 0;
            for (; i < 12; i += 2)
            {
                sMacID = szMAC.Substring(i, 2);
                byteMac[nPos++] = byte.Parse(sMacID, System.Globalization.NumberStyles.HexNumber);
            }

            j = 0x37;
            i = 0;
            for (; i < 6; i++)
            {
                j = j ^ byteMac[i];
                byteMac[i] = System.Convert.ToByte(j);
                sValidate = sValidate + byteMac[i].ToString("X2");
            }

            sKey = sKey.Substring(0, 12);
            if (sKey != sValidate) return false;

            return true;
        }

        /// <summary>
        /// The path is taken relative to the current directory; any failure is swallowed, leaves
        /// m_Reader unchanged and returns false.
        /// </summary>
        private bool OpenTextToFile(string FullPath)
        {

            bool lReturn = false;
            try
            {
                m_Reader = new StreamReader(@FullPath);
                lReturn = true;
            }
            catch
            {
            }
            return lReturn;

        }

        /// <summary>
        /// Returns one line, or an empty string when reading throws; at end of file
        /// StreamReader.ReadLine returns null, which is passed through.
        /// </summary>
        private string ReadKey()
        {
            string szLine = String.Empty;
            try
            {
                szLine = m_Reader.ReadLine();
            }
            catch
            {
                szLine = String.Empty;
            }
            return szLine;
        }

        /// <summary>
        /// Any error, such as a reader that was never opened, gives false.
        /// </summary>
        private bool CloseTextToFile()
        {
            bool bRet = false;
            try
            {
                m_Reader.Close();
                bRet = true;
            }
            catch
            {
            }
            return bRet;


        }
        /// <summary>
        /// Sends command 001 with node 002 to controller 000, the same request SystemCmd_Version
        /// makes. It returns all 120 buffer bytes as characters, including the zero bytes after the
        /// reply, without parsing.
        /// </summary>
        public bool ReadVersion(out string sData)
        {
            byte[] byteOut = new byte[120];
            bool lReturn = false;
            string szCmd;
            int i = 0;
            szCmd = "$00000100300200*";
            sData = string.Empty;
            try
            {
                i = 0;
                char c;
                foreach (char chrTemp in szCmd)
                {
                    c = chrTemp;		// Get Hex output
                    byteOut[i++] = System.Convert.ToByte(c);

                }

                if (SendMsg(byteOut))
                {
                    if (m_In.Length > 0)
                    {
                        for (i = 0; i < m_In.Length; i++)
                        {
                            sData = sData + System.Convert.ToChar(m_In[i]);
                        }
                    }
                    lReturn = true;
                }
            }
            catch
            {
                lReturn = false;
            }
            return lReturn;
        }

    }

}
