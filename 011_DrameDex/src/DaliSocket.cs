/*
 * Sends ASCII command frames to a controller over one TCP connection and decodes fixed positions
 * of its replies. Almost every frame has the shape "$", three-digit controller ID, three-digit
 * code, three-digit payload length, payload, then "00*": ReadPoints for bank 2 sends
 * "$000044003002" plus "00*", where "003" counts the three payload digits. Open must run first to
 * set netStream. The senders then go through SendMsg, which clears and refills the shared 120-byte
 * m_In buffer, so the parsing that follows a send must finish before the next call. DaliSend and
 * DaliSendEx wrap one address byte and one command byte in a hex payload with an XOR check byte,
 * and ReadDaliMemory chains three of them. The constructor also compares a key file with the first
 * IP-enabled adapter's MAC address and exposes the outcome as Licensed.
 */
using System;
using System.IO;
using System.Net.Sockets;
using System.Net;
using System.Diagnostics;
using System.Threading;
using System.Management;

namespace DrameDex
{
    /// <summary>
    /// Holds one TCP connection plus the settings (host, loop number, serial flag) that shape the
    /// frames built by its methods.
    /// </summary>
    public class DaliSocket : System.ICloneable
    {
        // System commands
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
        /// Sixteen consecutive values from 16 to 31, so the command for scene n is CMD_GOTO_SCENE0
        /// + n; scene 5, for example, is 21.
        /// </summary>
        public const byte CMD_GOTO_SCENE0 = 16;
        public const byte CMD_GOTO_SCENE1 = 17;
        public const byte CMD_GOTO_SCENE2 = 18;
        public const byte CMD_GOTO_SCENE3 = 19;
        public const byte CMD_GOTO_SCENE4 = 20;
        public const byte CMD_GOTO_SCENE5 = 21;
        public const byte CMD_GOTO_SCENE6 = 22;
        public const byte CMD_GOTO_SCENE7 = 23;
        public const byte CMD_GOTO_SCENE8 = 24;
        public const byte CMD_GOTO_SCENE9 = 25;
        public const byte CMD_GOTO_SCENE10 = 26;
        public const byte CMD_GOTO_SCENE11 = 27;
        public const byte CMD_GOTO_SCENE12 = 28;
        public const byte CMD_GOTO_SCENE13 = 29;
        public const byte CMD_GOTO_SCENE14 = 30;
        public const byte CMD_GOTO_SCENE15 = 31;
        /// <summary>
        /// Every code from 32 to 128, when sent with Direct false, gets the repeat flag in
        /// DaliSend. That covers reset, the store commands, and all the scene and group commands
        /// below.
        /// </summary>
        public const byte CMD_RESET = 32;
        public const byte CMD_STORE_DTR = 33;
        public const byte CMD_STORE_MAX_LEVEL = 42;
        public const byte CMD_STORE_MIN_LEVEL = 43;
        public const byte CMD_STORE_SYSFAIL_LEVEL = 44;
        public const byte CMD_STORE_PWRON_LEVEL = 45;
        public const byte CMD_STORE_FADETIME = 46;
        public const byte CMD_STORE_FADERATE = 47;
        /// <summary>
        /// Store-scene codes run from 64 to 79 (CMD_STORE_SCENE0 + n). The remove-from-scene,
        /// add-to-group and remove-from-group blocks that follow each run sixteen values on from
        /// 80, 96 and 112.
        /// </summary>
        public const byte CMD_STORE_SCENE0 = 64;
        public const byte CMD_STORE_SCENE1 = 65;
        public const byte CMD_STORE_SCENE2 = 66;
        public const byte CMD_STORE_SCENE3 = 67;
        public const byte CMD_STORE_SCENE4 = 68;
        public const byte CMD_STORE_SCENE5 = 69;
        public const byte CMD_STORE_SCENE6 = 70;
        public const byte CMD_STORE_SCENE7 = 71;
        public const byte CMD_STORE_SCENE8 = 72;
        public const byte CMD_STORE_SCENE9 = 73;
        public const byte CMD_STORE_SCENE10 = 74;
        public const byte CMD_STORE_SCENE11 = 75;
        public const byte CMD_STORE_SCENE12 = 76;
        public const byte CMD_STORE_SCENE13 = 77;
        public const byte CMD_STORE_SCENE14 = 78;
        public const byte CMD_STORE_SCENE15 = 79;
        public const byte CMD_REMOVE_FROM_SCENE0 = 80;
        public const byte CMD_REMOVE_FROM_SCENE1 = 81;
        public const byte CMD_REMOVE_FROM_SCENE2 = 82;
        public const byte CMD_REMOVE_FROM_SCENE3 = 83;
        public const byte CMD_REMOVE_FROM_SCENE4 = 84;
        public const byte CMD_REMOVE_FROM_SCENE5 = 85;
        public const byte CMD_REMOVE_FROM_SCENE6 = 86;
        public const byte CMD_REMOVE_FROM_SCENE7 = 87;
        public const byte CMD_REMOVE_FROM_SCENE8 = 88;
        public const byte CMD_REMOVE_FROM_SCENE9 = 89;
        public const byte CMD_REMOVE_FROM_SCENE10 = 90;
        public const byte CMD_REMOVE_FROM_SCENE11 = 91;
        public const byte CMD_REMOVE_FROM_SCENE12 = 92;
        public const byte CMD_REMOVE_FROM_SCENE13 = 93;
        public const byte CMD_REMOVE_FROM_SCENE14 = 94;
        public const byte CMD_REMOVE_FROM_SCENE15 = 95;
        public const byte CMD_ADD_TO_GROUP0 = 96;
        public const byte CMD_ADD_TO_GROUP1 = 97;
        public const byte CMD_ADD_TO_GROUP2 = 98;
        public const byte CMD_ADD_TO_GROUP3 = 99;
        public const byte CMD_ADD_TO_GROUP4 = 100;
        public const byte CMD_ADD_TO_GROUP5 = 101;
        public const byte CMD_ADD_TO_GROUP6 = 102;
        public const byte CMD_ADD_TO_GROUP7 = 103;
        public const byte CMD_ADD_TO_GROUP8 = 104;
        public const byte CMD_ADD_TO_GROUP9 = 105;
        public const byte CMD_ADD_TO_GROUP10 = 106;
        public const byte CMD_ADD_TO_GROUP11 = 107;
        public const byte CMD_ADD_TO_GROUP12 = 108;
        public const byte CMD_ADD_TO_GROUP13 = 109;
        public const byte CMD_ADD_TO_GROUP14 = 110;
        public const byte CMD_ADD_TO_GROUP15 = 111;
        public const byte CMD_REMOVE_FROM_GROUP0 = 112;
        public const byte CMD_REMOVE_FROM_GROUP1 = 113;
        public const byte CMD_REMOVE_FROM_GROUP2 = 114;
        public const byte CMD_REMOVE_FROM_GROUP3 = 115;
        public const byte CMD_REMOVE_FROM_GROUP4 = 116;
        public const byte CMD_REMOVE_FROM_GROUP5 = 117;
        public const byte CMD_REMOVE_FROM_GROUP6 = 118;
        public const byte CMD_REMOVE_FROM_GROUP7 = 119;
        public const byte CMD_REMOVE_FROM_GROUP8 = 120;
        public const byte CMD_REMOVE_FROM_GROUP9 = 121;
        public const byte CMD_REMOVE_FROM_GROUP10 = 122;
        public const byte CMD_REMOVE_FROM_GROUP11 = 123;
        public const byte CMD_REMOVE_FROM_GROUP12 = 124;
        public const byte CMD_REMOVE_FROM_GROUP13 = 125;
        public const byte CMD_REMOVE_FROM_GROUP14 = 126;
        public const byte CMD_REMOVE_FROM_GROUP15 = 127;
        public const byte CMD_STORE_SHORT_ADDR = 128;
        /// <summary>
        /// DaliSend gives frame type 0x83 to any code from 144 to 253 sent with Direct false. So
        /// every query code here, up to 196, is framed that way.
        /// </summary>
        public const byte CMD_QUERY_STATUS = 144;
        public const byte CMD_QUERY_BALLAST = 145;
        public const byte CMD_QUERY_LAMPFAILURE = 146;
        public const byte CMD_QUERY_LAMP_POWERON = 147;
        public const byte CMD_QUERY_LIMIT_ERROR = 148;
        public const byte CMD_QUERY_RESET_STATE = 149;
        public const byte CMD_QUERY_MISSING_SHORTADDR = 150;
        public const byte CMD_QUERY_VERSIONNUMBER = 151;
        public const byte CMD_QUERY_CONTENT_DTR = 152;
        public const byte CMD_QUERY_DEVICETYPE = 153;
        public const byte CMD_QUERY_PHYSICAL_MINIMUMLEVEL = 154;
        public const byte CMD_QUERY_POWER_FAILURE = 155;
        public const byte CMD_QUERY_ACTUAL_LEVEL = 160;
        public const byte CMD_QUERY_MAX_LEVEL = 161;
        public const byte CMD_QUERY_MIN_LEVEL = 162;
        public const byte CMD_QUERY_POWERON_LEVEL = 163;
        public const byte CMD_QUERY_SYSFAILLEVEL = 164;
        public const byte CMD_QUERY_FADETIME_FADERATE = 165;
        /// <summary>
        /// Scene level queries run from 176 to 191, CMD_QUERY_SCENELEVEL0 + n for scene n.
        /// </summary>
        public const byte CMD_QUERY_SCENELEVEL0 = 176;
        public const byte CMD_QUERY_SCENELEVEL1 = 177;
        public const byte CMD_QUERY_SCENELEVEL2 = 178;
        public const byte CMD_QUERY_SCENELEVEL3 = 179;
        public const byte CMD_QUERY_SCENELEVEL4 = 180;
        public const byte CMD_QUERY_SCENELEVEL5 = 181;
        public const byte CMD_QUERY_SCENELEVEL6 = 182;
        public const byte CMD_QUERY_SCENELEVEL7 = 183;
        public const byte CMD_QUERY_SCENELEVEL8 = 184;
        public const byte CMD_QUERY_SCENELEVEL9 = 185;
        public const byte CMD_QUERY_SCENELEVEL10 = 186;
        public const byte CMD_QUERY_SCENELEVEL11 = 187;
        public const byte CMD_QUERY_SCENELEVEL12 = 188;
        public const byte CMD_QUERY_SCENELEVEL13 = 189;
        public const byte CMD_QUERY_SCENELEVEL14 = 190;
        public const byte CMD_QUERY_SCENELEVEL15 = 191;
        public const byte CMD_QUERY_GROUPS0_7 = 192;
        public const byte CMD_QUERY_GROUPS8_15 = 193;
        public const byte CMD_QUERY_RANDOMADDRESS_H = 194;
        public const byte CMD_QUERY_RANDOMADDRESS_M = 195;
        public const byte CMD_QUERY_RANDOMADDRESS_L = 196;

        /// <summary>
        /// These codes reuse values defined above (CMD_TERMINATE equals CMD_QUERY_MAX_LEVEL at 161)
        /// because they travel in a different field. With AddrType AT_COMMAND, DaliSend sends the
        /// code as the address byte and the Cmd argument as its data byte.
        /// </summary>
        public const byte CMD_TERMINATE = 161;
        public const byte CMD_INITIALISE = 165;
        public const byte CMD_RANDOMISE = 167;
        /// <summary>
        /// In AT_COMMAND mode, CMD_COMPARE, CMD_VERIFY_SHORT_ADDRESS and CMD_QUERY_SHORT_ADDRESS
        /// get frame type 0x83. CMD_INITIALISE and CMD_RANDOMISE are the only ones framed with the
        /// repeat flag.
        /// </summary>
        public const byte CMD_COMPARE = 169;
        public const byte CMD_WITHDRAW = 171;
        public const byte CMD_SEARCHADDRH = 177;
        public const byte CMD_SEARCHADDRM = 179;
        public const byte CMD_SEARCHADDRL = 181;
        public const byte CMD_PROGRAM_SHORT_ADDRESS = 183;
        /// <summary>
        /// ReadDaliMemory sends this code, with the memory location as its data byte, before its
        /// read.
        /// </summary>
        public const byte CMD_DATA_TRANSFER_REGISTER = 163;
        public const byte CMD_VERIFY_SHORT_ADDRESS = 185;
        public const byte CMD_QUERY_SHORT_ADDRESS = 187;

        /// <summary>
        /// Address types as DaliSend applies them: AT_BALLAST doubles Addr, AT_GROUP doubles it and
        /// adds 0x80, AT_BROADCAST uses 0xFE, and AT_COMMAND passes Addr through unchanged.
        /// </summary>
        public const byte AT_COMMAND = 3;
        public const byte AT_BALLAST = 2;
        public const byte AT_GROUP = 1;
        public const byte AT_BROADCAST = 0;

        /// <summary>
        /// Host handed to TcpClient.Connect in Open; the constructor leaves it empty until
        /// IPAddress is set.
        /// </summary>
        private string m_IPAddress;
        /// <summary>
        /// Port handed to TcpClient.Connect; only the constructor sets it, to 1001.
        /// </summary>
        private short m_Port;
        /// <summary>
        /// Reader over the key file, live only between OpenTextToFile and CloseTextToFile during
        /// Validate.
        /// </summary>
        StreamReader m_Reader;
        /// <summary>
        /// Stream of tcpClient, set by Open; the send and drain loops use it directly.
        /// </summary>
        NetworkStream netStream;
        TcpClient tcpClient;
        /// <summary>
        /// Reply buffer of 120 bytes shared by all exchanges. SendMsg clears and refills it, so a
        /// caller must read its fields before the next send. The fixed offsets used by the parsers,
        /// such as 13, 15 and 56, index into it.
        /// </summary>
        byte[] m_In;
        /// <summary>
        /// Time the last reply bytes were read, set by SendMsg and WriteMsg; ClockTick measures
        /// from it.
        /// </summary>
        DateTime m_DataIn;
        /// <summary>
        /// When true, DaliSend and DaliSendEx return 0 without sending; no other method here reads
        /// it.
        /// </summary>
        bool   m_232;
        /// <summary>
        /// Result of Validate, computed once in the constructor and exposed as Licensed.
        /// </summary>
        bool m_Validate;
        /// <summary>
        /// Loop number, written as a single digit into DaliSend frames. Restore and Backup add 64
        /// to the ballast number when it is 2.
        /// </summary>
        byte   m_Loop;

        /// <summary>
        /// Runs the key-file check first, so construction queries WMI and the file system.
        /// Exceptions from GetMACAddress, or from parsing a short or non-hex MAC string, are not
        /// caught inside Validate and leave the constructor.
        /// </summary>
        public DaliSocket()
        {
            m_Validate = Validate();
            m_IPAddress = string.Empty;
            m_Port = 1001;
            m_In = new byte[120];
        }
  
        /// <summary>
        /// Only DaliSend and DaliSendEx read this flag.
        /// </summary>
        public bool SerialPort
        {
            get
            {
                return m_232;
            }
            set
            {
                m_232 = value;
            }
        }
        /// <summary>
        /// MemberwiseClone copies references, so the clone shares tcpClient, netStream and m_In
        /// with the original. A send or Close on either one acts on the same connection and reply
        /// buffer.
        /// </summary>
        public object Clone()
        {
            return MemberwiseClone();
        }

        public bool Licensed { get { return m_Validate; } }
        public string IPAddress { 
           get 
           {
              return m_IPAddress;
           } 
           set
           {
              m_IPAddress = value;
           }
        }
        public byte Loop
        {
            get
            {
                return m_Loop;
            }
            set
            {
                m_Loop = value;
            }
        }

        /// <summary>
        /// Reports false before Open, after an error that closed the client, or whenever reading
        /// Connected throws. TcpClient.Connected reflects the last socket operation rather than
        /// probing the peer.
        /// </summary>
        public bool IsOpen()
        {
            try
            {
                if (null == tcpClient || !tcpClient.Connected)
                  return false;
                else
                  return true;
            }
            catch(Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Creates a new TcpClient on each call, connects to m_IPAddress on m_Port and keeps its
        /// stream. It returns true only when the stream can both read and write. Connection
        /// failures are printed to the console and yield false.
        /// </summary>
        public bool Open()
        {
           bool bRet = false;
           try 
           {
             tcpClient = new TcpClient();
             tcpClient.Connect(m_IPAddress, m_Port);
             netStream = tcpClient.GetStream();
             // A stream missing either direction gets its client closed and leaves bRet false.
             if (!netStream.CanWrite || !netStream.CanRead) 
              {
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
              else
                 bRet = true;
           }
           catch (Exception e)
           {
               System.Console.WriteLine(e.ToString());
           }

           return bRet;
        }

        /// <summary>
        /// Closes the stream and then the client. Any exception is swallowed, including the one
        /// raised when tcpClient is still null because Open never ran.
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
        /// Sends code 048 for one ballast, waits one second, then reads away whatever arrived and
        /// returns 1 unless an exception was thrown. Ballast is zero-based on entry and becomes a
        /// three-digit one-based number, with loop 2 ballasts shifted up by 64. Ballast 0 on loop 2
        /// gives 1 + 64 = 65, so the frame is "$000048003065" followed by "00*".
        /// </summary>
        public byte Restore(int Ballast)
        {
            byte[] btMsg;
            string sMsg;
            int i;

            try
            {
               // get all devices into one operation mode
               Ballast++;
               if (m_Loop == 2)
                   Ballast += 64;

               sMsg = "$000048003" + Ballast.ToString("000") + "00*";
               btMsg = new byte[sMsg.Length];
               i = 0;

               foreach (char ch in sMsg)
                  btMsg[i++] = Convert.ToByte(ch);

               SendMsg(btMsg);
               Thread.Sleep(1000);
               
               // Each read overwrites m_In from index 0, so afterwards the buffer holds only the
               // last chunk read.
               while (netStream.DataAvailable)
                   netStream.Read(m_In, 0, m_In.Length);
               return 1;
            }
            catch
            {
                return 0;
            }
        }
        /// <summary>
        /// Builds the same frame as Restore but with code 047. It drains only what is already
        /// available once SendMsg returns, with no one-second pause.
        /// </summary>
        public byte Backup(int Ballast)
        {
            byte[] btMsg;
            string sMsg;
            int i;

            try
            {
                // get all devices into one operation mode
                Ballast++;
                if (m_Loop == 2)
                    Ballast += 64;

                sMsg = "$000047003" + Ballast.ToString("000") + "00*";
                btMsg = new byte[sMsg.Length];
                i = 0;

                foreach (char ch in sMsg)
                    btMsg[i++] = Convert.ToByte(ch);

                SendMsg(btMsg);

                while (netStream.DataAvailable)
                    netStream.Read(m_In, 0, m_In.Length);
                return 1;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// The payload is offset "001" plus one digit, four characters in all, so the length field
        /// is "004". Controller 3 with bRunMode true gives "$003001004" + "0011" + "00*". The
        /// 22-byte buffer holds these 17 characters, and the five zero bytes after them go out too
        /// because SendMsg writes the whole array. Errors are swallowed and the reply is not
        /// inspected.
        /// </summary>
        public void SystemCmd_RunMode(int nCountollerID, bool bRunMode)
        {
            byte[] btMsg = new byte[22];
            string sOutput;
            int i = 0;
            // bank 0, controller version manu details
            string bank = "001";
          
            // offset 0x01 controller command execution  
            string offset = "001";
            string sValue;
            if (bRunMode)
                sValue = "1";
            else
                sValue = "0";
            string strlen =  offset + sValue;
            string strcontr;
            int j;

            j = strlen.Length; 
            strcontr = j.ToString("000");
            sOutput = "$" + nCountollerID.ToString("000")+ bank + strcontr + strlen + "00*";
            try
            {
                i = 0;
                foreach(char ch2 in sOutput)
                    btMsg[i++] = Convert.ToByte(ch2);

                SendMsg(btMsg);
            }
            catch
            {
            }
	    }


        /// <summary>
        /// Builds the same frame as SystemCmd_RunMode, with offset "003" in place of "001".
        /// </summary>
        public void SystemCmd_Trace(int nCountollerID, bool bTrace)
        {
            byte[] btMsg = new byte[22];
            string sOutput;
            int i = 0;
            // bank 0, controller version manu details
            string bank = "001";

            string offset = "003";
            string sValue;
            if (bTrace)
                sValue = "1";
            else
                sValue = "0";
            string strlen = offset + sValue;
            string strcontr;
            int j;

            j = strlen.Length;
            strcontr = j.ToString("000");
            sOutput = "$" + nCountollerID.ToString("000") + bank + strcontr + strlen + "00*";

            try
            {
                i = 0;
                foreach (char ch2 in sOutput)
                    btMsg[i++] = Convert.ToByte(ch2);

                SendMsg(btMsg);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Sends offset "002" under code 001 with length "003". When a reply arrives, it pulls
        /// fixed-position fields from m_In: eight model characters from index 17 when byte 16 is a
        /// space, otherwise from 28; nine version characters from 36 to 44; and a flag taken as the
        /// byte at 56 minus '0'. A '3' there gives 3, while a non-digit byte wraps in the byte
        /// cast. It returns false when no reply arrives or anything throws.
        /// </summary>
        public bool SystemCmd_Version(int nCountollerID, out string sModel, out string sVersion, out byte btFlag)
        {
            byte[] btMsg = new byte[22];
            string sOutput;
            int i = 0;
            int nIndex, nEnd;
            // bank 0, controller version manu details
            string bank = "001";
            // offset 0x02 controller type
            string offset = "002";
            string sLen;
            bool bRet = false;

            sModel = string.Empty;
            sVersion = string.Empty;
            btFlag = 0;
            int j;

            sLen = offset;

            j = sLen.Length; 
            sLen = j.ToString("000");
            sOutput = "$" + nCountollerID.ToString("000")+ bank + sLen + offset + "00*";

            try
            {
                i = 0;
                foreach(char ch2 in sOutput)
                    btMsg[i++] = Convert.ToByte(ch2);

                if ((true == SendMsg(btMsg)) && (0 < m_In.Length))
                {
                  // get Controller model
                  if ((char)m_In[16] == ' ')
                  {
                      nIndex = 17;
                      nEnd = nIndex + 8;
                  }
                  else
                  {
                      nIndex = 28;
                      nEnd = nIndex + 8;
                  }
                  for (i = nIndex; i < nEnd; i++) 
                    sModel +=  Convert.ToChar(m_In[i]);

                  // get the firmware version. 
                  for (i =36; i < 45; i++)
                     sVersion += Convert.ToChar(m_In[i]);
                  // flag
                  btFlag = (Byte)(m_In[56] - 0x030);
                  bRet = true;
                }
            }
            catch
            {
            }
            return bRet;
        }
        /// <summary>
        /// Sends the controller-000 code 008 request, the same shape ReadClock uses, then drains
        /// pending bytes. It does this only when t.Minutes, the 0 to 59 minutes part of the time
        /// since the last reply, is 2 or more. Errors are swallowed.
        /// </summary>
        public void ClockTick()
        {
            byte[] btMsg;
            string sMsg;
            int i;

            TimeSpan t = System.DateTime.Now.Subtract(m_DataIn);
            if (t.Minutes < 2)
                return;

            try
            {
                sMsg = "$00000800000*";
                btMsg = new byte[sMsg.Length];
                i = 0;

                foreach (char ch in sMsg)
                    btMsg[i++] = Convert.ToByte(ch);

                SendMsg(btMsg);
                while (netStream.DataAvailable)
                    netStream.Read(m_In, 0, m_In.Length);
            }
            catch
            {
                return;
            }
        }


        /// <summary>
        /// Sends code 131 with an empty payload (length "000") for controller 000 and drains
        /// leftover bytes. It returns 1 unless an exception was thrown, without checking the reply
        /// content.
        /// </summary>
        public byte SendInit()
        {
            byte[] btMsg;
            string sMsg = "$00013100000*";
            int i;
            btMsg = new byte[sMsg.Length];

            try
            {
                i = 0;
                foreach (char ch in sMsg)
                    btMsg[i++] = Convert.ToByte(ch);

                SendMsg(btMsg);

                while (netStream.DataAvailable)
                    netStream.Read(m_In, 0, m_In.Length);
                return 1;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Builds a code 130 frame with a ten-character payload: the loop digit, then type,
        /// address, command and check byte as two hex digits each, then a repeat flag digit. The
        /// 23-byte buffer first holds the binary bytes used for the check and is then overwritten
        /// by the 23 ASCII characters, which exactly fill it. On a reply, three bytes from m_In
        /// index 13 go to btMsg and 1 is returned. An m_Loop above 9 adds a digit, overflows the
        /// buffer and returns 0 through the catch.
        /// </summary>
        public uint DaliSend(byte AddrType, byte Addr,
                             bool Direct, byte Cmd, out byte[] btMsg)
        {
            byte[] btMessage = new byte[23];
            byte btAddr;
            uint cr = 0;
            bool bAbleToRepeat;
            byte CmdType, btCRC;
            string sOutput;
            int i = 0;

            // With the serial flag set nothing is sent and btMsg is null, so callers must check
            // the return value before indexing it.
            if (m_232)
            {
                cr = 0;
                btMsg = null;
                return cr;
            }
            
            sOutput = "$000130010"+m_Loop.ToString("0");
            // btMsg is allocated before sending, so a send with no reply still hands back three
            // zero bytes alongside a 0 result.
            btMsg = new byte[3];


            // if command type or broadcast,etc
            if (AddrType == AT_COMMAND)
            {
               btAddr = Addr;
               if ((btAddr == CMD_COMPARE) || 
                    (btAddr == CMD_VERIFY_SHORT_ADDRESS) ||
                    (btAddr == CMD_QUERY_SHORT_ADDRESS))
               {
                  // if compare,verify or query command type
                  CmdType = 0x83;
               }
               else
               {
                  // other
                  CmdType = 0xA3;
               }
               if ((btAddr == CMD_INITIALISE) || (btAddr == CMD_RANDOMISE))
                   bAbleToRepeat = true;
               else
                   bAbleToRepeat = false;
            }
            else
            {
               // Address byte examples: ballast 5 with Direct false gives 5 * 2 + 1 = 11 (0x0B);
               // group 3 with Direct false gives 3 * 2 + 1 + 0x80 = 0x87. Broadcast stays 0xFE
               // with Direct true and becomes 0xFF with Direct false. The byte cast wraps for Addr
               // 128 and above.
               if ( AddrType == AT_BROADCAST)    // broadcast
               {
                   btAddr = 0xFE;//254;
               }
               else
               {
                   btAddr = (byte)(Addr * 2);       // short address
               }
               if (!Direct)					// direct or indirect
               {
                   btAddr += 1;
               }
               if (AddrType == AT_GROUP)   
               {
                   btAddr += 0x080;                    // group address
               }

               // Only indirect commands can carry the repeat flag; codes 32 to 128 and 224 to 240
               // set it.
               if (!Direct)
               {
                  // if can  is an adc or flash operation 
                  if (((int)Cmd >= 32 && (int)Cmd <= 128) || 
                      ((int)Cmd >= 224 && (int)Cmd <= 240))    
                    bAbleToRepeat = true;
                  else
                    bAbleToRepeat = false;
               }
               else
               {
                   bAbleToRepeat = false;
               }

			    // Indirect codes from 144 to 253 get type 0x83 and everything else gets 0xA3. For
			    // example, CMD_QUERY_ACTUAL_LEVEL (160) sent to ballast 5 has type 0x83 and
			    // address 0x0B.
			    if ( !Direct && Cmd >= 144 && Cmd <= 253 )   // if read command
                {
                    CmdType = 0x83;               // set read command type
                }
                else
                {
                    CmdType = 0xA3;               // set other command type
                }

                // Broadcast with Addr 0xA3 replaces both the type and the address chosen above
                // with 0xA3; the repeat flag stays as computed.
                if ((0 == AddrType) && (0xA3 == Addr))
                {
                   CmdType = 0xA3;
                   btAddr = 0xA3;
                }
            }
            
            try
            {
                btMessage[0] = CmdType;
                btMessage[1] = 0;
                btMessage[2] = 0;
                btMessage[3] = 0;
                btMessage[4] = btAddr;
                btMessage[5] = Cmd;

                // The check byte is the XOR of bytes 0 to 5. Bytes 1 to 3 are zero, so it equals
                // type ^ address ^ command. The example above gives 0x83 ^ 0x0B ^ 0xA0 = 0x28 and
                // the hex text "830BA028".
                btCRC = 0;
                GetCrc(btMessage, ref btCRC, 6);
                btMessage[6] = btCRC;

                sOutput += CmdType.ToString("X2");
                sOutput += btAddr.ToString("X2");
                sOutput += Cmd.ToString("X2");
                sOutput += btCRC.ToString("X2");

                if (bAbleToRepeat)
                    sOutput += "1";
                else
                    sOutput += "0";
                sOutput +=  "00*";

                i = 0;
                foreach(char ch in sOutput)
                    btMessage[i++] = Convert.ToByte(ch);

                // Reply bytes 13 to 15 are returned raw; ReadDaliMemory uses the middle one as the
                // value read.
                if (SendMsg(btMessage))
                {
                    i = 13;
                    for (int j = 0; j < 3; j++)
                    {
                        btMsg[j] = m_In[i++];
                    }
                    cr = 1;
                }
                
            }
            catch
            {
                cr = 0;
            }
            
        

            return cr;
        }

        /// <summary>
        /// Uses the same framing as DaliSend with one difference for indirect commands:
        /// bForceRepeat sets the repeat flag instead of the 224 to 240 range. Any indirect command
        /// can therefore be sent with the flag, while codes 32 to 128 still get it.
        /// </summary>
        public uint DaliSendEx(byte AddrType, byte Addr, bool Direct, 
                                byte Cmd, bool bForceRepeat, out byte[] btMsg)
        {
            byte[] btMessage = new byte[23];
            byte btAddr;
            uint cr = 0;
            bool bAbleToRepeat;
            byte CmdType, btCRC;
            string sOutput;
            int i = 0;

            if (m_232)
            {
                cr = 0;
                btMsg = null;
                return cr;
            }
            sOutput = "$000130010" + m_Loop.ToString("0");
            btMsg = new byte[3];


            // if command type or broadcast,etc
            if (AddrType == AT_COMMAND)
            {
                btAddr = Addr;
               if ((btAddr == CMD_COMPARE) || 
                    (btAddr == CMD_VERIFY_SHORT_ADDRESS) ||
                    (btAddr == CMD_QUERY_SHORT_ADDRESS))
               {
                  // if compare,verify or query command type
                  CmdType = 0x83;
               }
               else
               {
                  // other
                  CmdType = 0xA3;
               }
               if ((btAddr == CMD_INITIALISE) || (btAddr == CMD_RANDOMISE))
                   bAbleToRepeat = true;
               else
                   bAbleToRepeat = false;
            }
            else
            {
               if ( AddrType == AT_BROADCAST)    // broadcast
               {
                   btAddr = 0xFE;//254;
               }
               else
               {
                   btAddr = (byte)(Addr * 2);       // short address
               }
               if (!Direct)					// direct or indirect
               {
                   btAddr += 1;
               }
               if (AddrType == AT_GROUP)   
               {
                   btAddr += 0x080;                    // group address
               }

               if (!Direct)
               {
                  // if can  is an adc or flash operation 
                  if (((int)Cmd >= 32 && (int)Cmd <= 128) || bForceRepeat)
                    bAbleToRepeat = true;
                  else
                    bAbleToRepeat = false;
               }
               else
               {
                   bAbleToRepeat = false;
               }

			    if ( !Direct && Cmd >= 144 && Cmd <= 253 )   // if read command
                {
                    CmdType = 0x83;               // set read command type
                }
                else
                {
                    CmdType = 0xA3;               // set other command type
                }

                if ((0 == AddrType) && (0xA3 == Addr))
                {
                   CmdType = 0xA3;
                   btAddr = 0xA3;
                }
            }
            
            try
            {
                btMessage[0] = CmdType;
                btMessage[1] = 0;
                btMessage[2] = 0;
                btMessage[3] = 0;
                btMessage[4] = btAddr;
                btMessage[5] = Cmd;

                btCRC = 0;
                GetCrc(btMessage, ref btCRC, 6);
                btMessage[6] = btCRC;

                sOutput += CmdType.ToString("X2");
                sOutput += btAddr.ToString("X2");
                sOutput += Cmd.ToString("X2");
                sOutput += btCRC.ToString("X2");

                if (bAbleToRepeat)
                    sOutput += "1";
                else
                    sOutput += "0";
                sOutput +=  "00*";

                i = 0;
                foreach(char ch in sOutput)
                    btMessage[i++] = Convert.ToByte(ch);

                if (SendMsg(btMessage))
                {
                    i = 13;
                    for (int j = 0; j < 3; j++)
                    {
                        btMsg[j] = m_In[i++];
                    }
                    cr = 1;
                }
                
            }
            catch
            {
                cr = 0;
            }



            return cr;
        }

        /// <summary>
        /// The payload is the decimal address plus three hex bytes, nine characters as the "009"
        /// length states, so the frame is exactly 22 characters and fills the buffer. It returns 1
        /// whenever no exception occurs, even when SendMsg got no reply.
        /// </summary>
        public uint PrimePoint(byte Addr, byte Flags, byte PartID, byte DeviceID)
        {
            byte[] btMsg = new byte[22];
            uint cr = 1;
            string sMsg;
            int i = 0;

            sMsg = "$000041009";
        
            try
            { 
                sMsg += Addr.ToString("000");
                sMsg += Flags.ToString("X2");
                sMsg += PartID.ToString("X2");
                sMsg += DeviceID.ToString("X2");
                sMsg += "00*";
                i = 0;
                foreach (char ch in sMsg)
                    btMsg[i++] = Convert.ToByte(ch);
                    
                SendMsg(btMsg);
            }
            catch
            {
                cr = 0;
            }

            return cr;
        }

        /// <summary>
        /// The "019" length leaves 16 characters for Areas after the three-digit address. The
        /// 33-byte buffer fits up to 17, so a 16-character string sends one trailing zero byte, and
        /// a longer one overflows and returns 0 through the catch. A send with no reply also
        /// returns 0.
        /// </summary>
        public uint PrimeArea(byte Addr, string Areas)
        {
            byte[] btMsg = new byte[33];
            uint cr = 1;
            string sMsg; 
            int i = 0;

            sMsg = "$000125019";
            try
            {
                sMsg += Addr.ToString("000");
                sMsg += Areas;
                sMsg += "00*";
                i = 0;
                foreach (char ch in sMsg)
                    btMsg[i++] = System.Convert.ToByte(ch);
                    
                if (!SendMsg(btMsg))
                      cr = 0;
            }
            catch
            {
                cr = 0;
            }

            return cr;
        }
        
        
        /// <summary>
        /// The "167" length leaves 160 characters for Values after the address, count and flags.
        /// That makes a 180-character frame in a 200-byte buffer, and the remaining zero bytes go
        /// out with it. More than 180 characters overflows and returns 0, while a missing reply
        /// still returns 1.
        /// </summary>
        public uint PrimeList(byte Addr, byte Count, byte Flags, string Values)
        {
            byte[] btMsg = new byte[200];
            uint cr = 1;
            string sMsg;
            int i = 0;

            sMsg = "$000153167";
 
            try
            {
                sMsg += Addr.ToString("000");
                sMsg += Count.ToString("X2");
                sMsg += Flags.ToString("X2");
                sMsg += Values;
                sMsg += "00*";
                i = 0;
                foreach (char ch in sMsg)
                    btMsg[i++] = Convert.ToByte(ch);

     
                SendMsg(btMsg);

            }
            catch
            {
                cr = 0;

            }
            return cr;
        }
        /// <summary>
        /// The "067" length leaves 64 characters for Steps after the three-digit ID. The 81-byte
        /// buffer has one byte to spare, so 65 characters is the most that fits before the catch
        /// returns 0.
        /// </summary>
        public uint PrimeSeq(byte ID, string Steps)
        {
            byte[] btMsg = new byte[81];
            uint cr = 1;
            string sMsg;
            int i = 0;

            sMsg = "$000091067";
 
            try
            {
                sMsg += ID.ToString("000");
                sMsg += Steps;
                sMsg += "00*";
                i = 0;
                foreach (char ch in sMsg)
                    btMsg[i++] = Convert.ToByte(ch);

     
                SendMsg(btMsg);

            }
            catch
            {
                cr = 0;

            }
            return cr;
        }

        /// <summary>
        /// The twelve-character payload is the ID as three digits, bEnabled as ToString writes it,
        /// then year, month, day and day count as two digits each. A single-digit bEnabled gives a
        /// 25-character frame that exactly fills the buffer. Any field that needs one more digit
        /// overflows it, prints the stack trace and returns 0.
        /// </summary>
        public uint PrimeHolidays(byte ID, byte bEnabled, byte Year, 
                                  byte Month, byte Day, byte Days)
        {
            byte[] btMsg = new byte[25];
            uint cr = 1;
            string sMsg;
            int i = 0;

            sMsg = "$000071012";
  
            try
            {
                sMsg += ID.ToString("000");
                sMsg += bEnabled.ToString();
                sMsg += Year.ToString("00");
                sMsg += Month.ToString("00");
                sMsg += Day.ToString("00");
                sMsg += Days.ToString("00");
                sMsg += "00*";
                i = 0;
                foreach (char ch in sMsg)
                    btMsg[i++] = Convert.ToByte(ch);

     
                SendMsg(btMsg);

            }
            catch (Exception ex)
            {
                cr = 0;
                System.Console.WriteLine(ex.StackTrace);
            }
            return cr;
        }


        /// <summary>
        /// The 31-character payload is the ID, enable digit, date and day count in decimal, a
        /// literal "0", the mask as two hex digits, and Time as five hex digits (3600 becomes
        /// "00E10"). Then come a one-digit Type and End and Period as five hex digits each. The
        /// frame is 44 characters in a 45-byte buffer. One field widened by a digit still fits,
        /// while two overflow and return 0, as does a send with no reply.
        /// </summary>
        public uint PrimeTimers(byte ID, byte bEnabled, byte Year, byte Month,
                                   byte Day, byte Days, byte Mask, 
                                   long Time, byte Type, long End, long Period)
        {
            byte[] btMsg = new byte[45];
            uint cr = 1;
            string sMsg;
            int i = 0;

            sMsg = "$000061031";
            try
            {
                sMsg += ID.ToString("000");
                sMsg += bEnabled.ToString();
                sMsg += Year.ToString("00");
                sMsg += Month.ToString("00");
                sMsg += Day.ToString("00");
                sMsg += Days.ToString("00");
                sMsg += "0";
                sMsg += Mask.ToString("X2");
                sMsg += Time.ToString("X5");
                sMsg += Type.ToString("0");
                sMsg += End.ToString("X5");
                sMsg += Period.ToString("X5");
                sMsg += "00*";
                i = 0;
                foreach (char ch in sMsg)
                    btMsg[i++] = Convert.ToByte(ch);

                if (!SendMsg(btMsg))
                    cr = 0;
            }
            catch
            {
                cr = 0;
            }

            return cr;
            
        }

        /// <summary>
        /// Loop is zero-based on entry and sent as one one-based digit. Loop 1 becomes "2", giving
        /// "$0000450012" + "00*", 14 characters that exactly fill the buffer. Loop 9 or more needs
        /// two digits, overflows and returns 0.
        /// </summary>
        public uint ClearPoints(int Loop)
        {
            byte[] btMessage = new byte[14];
            uint cr = 1;
            string sMessage;
            int i = 0;

            Loop++;

            sMessage = "$000045001" + Loop.ToString("0") + "00*";

            try
            {
               i = 0;
               foreach (char ch in sMessage)
                   btMessage[i++] = Convert.ToByte(ch);

                SendMsg(btMessage);
                
            }
            catch
            {
                cr = 0;
            }

            return cr;
        }

        /// <summary>
        /// Unlike the other frames, the two-digit decimal date and time fields follow the
        /// controller ID directly, then the "00*" trailer. The buffer is sized to the string, so a
        /// wider value lengthens the frame rather than overflowing. The reply is not checked and
        /// errors are swallowed.
        /// </summary>
        public void SetClock(int ControllerID, byte Year,
                              byte Month, byte Day, byte Hour, byte Min,
                              byte Sec)
        {
            byte[] btMsg;
            string sMsg;
            int i = 0;


            sMsg = "$";
            sMsg += ControllerID.ToString("000");
            sMsg += Year.ToString("00");
            sMsg += Month.ToString("00");
            sMsg += Day.ToString("00");
            sMsg += Hour.ToString("00");
            sMsg += Min.ToString("00");
            sMsg += Sec.ToString("00");
            sMsg += "00*";

            btMsg = new byte[sMsg.Length];

            try
            {
               i = 0;
               foreach (char ch in sMsg)
                   btMsg[i++] = Convert.ToByte(ch);

                SendMsg(btMsg);

            }
            catch
            {
                return;
            }
        }

        /// <summary>
        /// Requests code 008 with no payload and decodes eight two-digit decimal fields from m_In
        /// starting at index 12. Year, month, day, hour, minute and second come first, then
        /// Standard at 24 and Flags at 26. All outputs stay 0 and false is returned when no reply
        /// arrives.
        /// </summary>
        public bool ReadClock(int nControllerID, out byte Year, out byte Month,
            out byte Day, out byte Hour, out byte Min, out byte Sec,
            out byte Standard, out byte Flags)
        {
            byte[] btMsg;
            bool bRet = false;
            string sMsg;
            int i = 0;

            Year = 0;
            Month = 0;
            Day = 0;
            Hour = 0;
            Min = 0;
            Sec = 0;
            Standard = 0;
            Flags = 0;

            sMsg = "$" + nControllerID.ToString("000") + "00800000*";
            btMsg = new byte[sMsg.Length];

            try
            {
                i = 0;
                foreach (char ch in sMsg)
                    btMsg[i++] = Convert.ToByte(ch);

               if (SendMsg(btMsg))
               {
                  if (m_In.Length >= 27)
                  {
                     i = 12;
                     Year = ExtractNumber(m_In, i);
                     i +=2;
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

                     bRet = true;
                  }
               }  
            }
            catch
            {
                bRet = false;
            }
            return bRet;
        }



        /// <summary>
        /// Points are grouped sixteen to a bank, with banks numbered from 1 and six hex characters
        /// per point. Point 37 is bank 37 / 16 + 1 = 3 at offset (37 - 32) * 6 = 30. The six
        /// characters split into comms, status and level bytes. A failed read leaves the defaults
        /// 1, 0 and 255.
        /// </summary>
        public bool ReadPoint(int Point, out byte Comms, out byte Status,out byte Level)
        {
            int Pos;
            int Bank;
            string Temp = "";
            string sData = "";
            bool bt = false;

            Comms = 1;
            Status = 0;
            Level = 255;

            Bank = (int)(Point / 16);
            Pos =  Point - Bank * 16;
            Pos *= 6;
            Bank++;

            if (ReadPoints(Bank, out sData))
            {
                Temp = sData.Substring(Pos , 6);
                Comms = Byte.Parse(Temp.Substring(0, 2), System.Globalization.NumberStyles.HexNumber);
                Status = Byte.Parse(Temp.Substring(2, 2), System.Globalization.NumberStyles.HexNumber);
                Level = Byte.Parse(Temp.Substring(4, 2), System.Globalization.NumberStyles.HexNumber);
                bt = true;
                
            }

            return bt;
        }

        /// <summary>
        /// Picks the bank as ReadPoint does (Point 20 reads bank 2) but decodes all sixteen
        /// entries. The arrays are therefore indexed by position within the bank, not by Point.
        /// </summary>
        public bool ReadBank(int Point, out byte[] Comms, out byte[] Status, out byte[] Level)
        {
            int Pos;
            int Bank;
            string Temp = "";
            string sData = "";
            bool bt = false;

            Comms = new byte[16];
            Status = new byte[16];
            Level = new byte[16];

            Bank = (int)(Point / 16);
            Pos = Point - Bank * 16;
            Pos *= 6;
            Bank++;

            if (ReadPoints(Bank, out sData))
            {
               Pos = 0;
               for (; Pos < 16; Pos++)
               {
                  Temp = sData.Substring(Pos * 6, 6);
                  Comms[Pos] = Byte.Parse(Temp.Substring(0, 2), System.Globalization.NumberStyles.HexNumber);
                  Status[Pos] = Byte.Parse(Temp.Substring(2, 2), System.Globalization.NumberStyles.HexNumber);
                  Level[Pos] = Byte.Parse(Temp.Substring(4, 2), System.Globalization.NumberStyles.HexNumber);
               }
               bt = true;
            }

            return bt;
        }



        /// <summary>
        /// Sends code 044 for one bank and copies reply bytes 15 to 110 into sData, 96 characters
        /// that hold sixteen six-character point records. It returns true whenever a reply arrived.
        /// Because m_In was cleared before the send, a shorter reply leaves NUL characters in sData
        /// where it ended.
        /// </summary>
        public bool ReadPoints(int nBank, out string sData)
        {
            byte[] btMsg = new byte[120];
            bool cr = false;
            string sMsg;
            int i = 0;
            int j;

            sMsg = "$000044003" + nBank.ToString("000") + "00*";
            sData = string.Empty;
            
            try
            {
                i = 0;
                foreach (char ch in sMsg)
                    btMsg[i++] = Convert.ToByte(ch);

                if (SendMsg(btMsg))
                {
                    if (m_In.Length >= 96)
                    {
                        for (j = 15; j < 111; j++)
                        {
                                 sData += Convert.ToChar(m_In[j]);
                        }
                    }
                    cr = true;
                }
            }
            catch
            {
                cr = false;    
            }

            return cr;
        }
        /// <summary>
        /// Reply bytes 15 to 78 of code 126 give 64 characters, split into sixteen four-character
        /// segments starting at n * 4. Each segment goes to a new GroupInfo through Prime. An
        /// exception returns false, keeping the entries filled so far.
        /// </summary>
        public bool ReadGroups(int nBank, out GroupInfo[] Groups)
        {
            int Count;
            byte[] btMsg = new byte[120];
            bool cr = false;
            string sMsg, sSegment, sData;
            int i = 0;

            Groups = new GroupInfo[16];

            sMsg = "$000126003" + nBank.ToString("000") + "00*";
            sData = string.Empty;
            
            try
            {
                i = 0;
                foreach (char ch in sMsg)
                    btMsg[i++] = Convert.ToByte(ch);

                if (SendMsg(btMsg))
                {
                    if (m_In.Length >= 79)
                    {
                        for (int j = 15; j < 79; j++)
                        {
                                 sData += Convert.ToChar(m_In[j]);
                        }
                    }
                    i = 0;
                    for (Count = 0; Count < 16; Count++)
                    {
                        i = Count * 4;
                        sSegment = sData.Substring(i, 4);
                        Groups[Count] = new GroupInfo();
                        Groups[Count].Prime(sSegment);
                    }
                    cr = true;
                }
            }
            catch
            {
                cr = false;    
            }

            return cr;
        }

        /// <summary>
        /// Reply bytes 15 to 94 of code 042 give 80 characters, read as sixteen five-digit hex
        /// counts; the segment "003E8" is 1000. A segment that is not hex throws, and the method
        /// returns false.
        /// </summary>
        public bool ReadLampHours(int nBank, out long[] lHours)
        {
            int Count;
            byte[] btMsg = new byte[97];
            bool cr = false;
            string sMsg, sSegment, sData;
            int i = 0;

            lHours = new long[16];

            sMsg = "$000042003" + nBank.ToString("000") + "00*";
            sData = string.Empty;
            
            try
            {
                i = 0;
                foreach (char ch in sMsg)
                    btMsg[i++] = Convert.ToByte(ch);

                if (SendMsg(btMsg))
                {
                    if (m_In.Length >= 90)
                    {
                        for (int j = 15; j < 95; j++)
                        {
                                 sData += Convert.ToChar(m_In[j]);
                        }
                    }
                    i = 0;
                    for (Count = 0; Count < 16; Count++)
                    {
                        i = Count * 5;
                        sSegment = sData.Substring(i, 5);
                        lHours[Count] = Int64.Parse(sSegment, System.Globalization.NumberStyles.HexNumber);
                    }
                    cr = true;
                }
            }
            catch
            {
                cr = false;    
            }

            return cr;
        }

        /// <summary>
        /// Makes three DaliSend calls in order. First the location goes out as data of
        /// CMD_DATA_TRANSFER_REGISTER. Then, if nBank is 0 or more, nBank goes out as data of
        /// special command 195. Last comes an indirect command 197 to the ballast, whose reply byte
        /// 1 is the value. A negative Location or nBank skips its step, and the first two results
        /// are not checked.
        /// </summary>
        public bool ReadDaliMemory(byte bytAddress, int nBank, int Location, out byte btValue)
        {
            bool bRet = false;
            btValue = 0;
            try
            {
                byte[] btMsg;
                if (Location >= 0)
                   DaliSend(AT_COMMAND, DaliSocket.CMD_DATA_TRANSFER_REGISTER,  true, (byte)Location, out btMsg);
                if (nBank>=0)
                  DaliSend(AT_COMMAND, 195,  true, (byte)nBank, out btMsg);
                if ( 1 == DaliSend(AT_BALLAST, bytAddress, false, 197, out btMsg))
                {
                   bRet = true;
                   btValue = btMsg[1];
                }
                else
                   bRet = false;
            }
            catch
            {
                bRet = false;
            }
            return bRet;
        }

        /// <summary>
        /// Reads two ASCII decimal digits at nPos and nPos + 1: '2' and '5' give 2 * 10 + 5 = 25.
        /// Non-digit bytes wrap in the byte casts instead of throwing, while reading past the array
        /// end throws.
        /// </summary>
        byte ExtractNumber(byte[] byteString, int nPos)
        {
            byte btNo = (byte)((byteString[nPos] - 0x030) * 10);
            btNo += (byte )(byteString[nPos + 1] - (byte)0x030);
            return btNo;
        }
        /// <summary>
        /// Encodes the string as ASCII, so characters outside ASCII become '?', and sends it
        /// through the byte overload.
        /// </summary>
        public bool SendMsg(string message)
        {
            byte[] byteMsg = System.Text.Encoding.ASCII.GetBytes(message);
            return SendMsg(byteMsg);
        }

        /// <summary>
        /// Writes the whole array, then waits for the first data to arrive. On each packet it
        /// sleeps 50 ms so more of the reply can arrive, and reads into m_In, until the "*" that
        /// ends the reply; m_In is cleared first. If nothing arrives before the timeout it returns
        /// false. Any exception closes the stream and the client, so IsOpen then
        /// reports false.
        /// </summary>
        public bool SendMsg(byte[] byteMsg)
        {
           DateTime dtStart = System.DateTime.Now;
           bool bRet = false;
           bool bWait = true;
           int nRead = 0;
           // Clearing first means any position the reply does not reach reads as zero in the
           // parsers.
           Array.Clear(m_In, 0, m_In.Length);
           
           try
           {
             netStream.Write(byteMsg, 0, byteMsg.Length);
             while(bWait)
             {
                if(netStream.DataAvailable)
                {
                    Thread.Sleep(50);
                    // A reply that arrives in pieces is read on until the "*" that ends it.
                    nRead += netStream.Read(m_In, nRead, m_In.Length - nRead);
                    m_DataIn = System.DateTime.Now;
                    // Keeps reading until the last byte read is '*' or the 120-byte buffer is
                    // full.
                    bWait = m_In[nRead - 1] != '*' && nRead < m_In.Length;
                    bRet = true;
                }
                // ts.Seconds is the 0 to 59 seconds part of the span since the write. bRet stays
                // true if any packet arrived before the loop ended.
                TimeSpan ts = System.DateTime.Now.Subtract(dtStart);
                if (ts.Seconds > 10)
                {
                    bWait = false;

                }


             }
           }
           catch
           {
              try
              {
                 netStream.Close();
                 tcpClient.Close();
              }
              catch(Exception)
              {

              }


           }
           return bRet; 
        }

        /// <summary>
        /// ASCII-encodes the string and passes it to the byte overload.
        /// </summary>
        public bool WriteMsg(string message, out byte[] byteOut)
        {
            byte[] byteMsg = System.Text.Encoding.ASCII.GetBytes(message);
            return WriteMsg(byteMsg, out byteOut);
        }

        /// <summary>
        /// Unlike SendMsg, it returns a copy of the first Read after a 50 ms pause in byteOut,
        /// without looking for '*'. It also does not clear m_In first, so buffer bytes past nCount
        /// keep older data. byteOut stays null and the result is false when nothing arrives in time
        /// or the write throws. An error closes the stream and client, as in SendMsg.
        /// </summary>
        public bool WriteMsg(byte[] byteMsg, out byte[] byteOut)
        {
           DateTime dtStart = System.DateTime.Now;
           bool bRet = false;
           bool bWait = true;
           int nCount;
           byteOut = null;
           try
           {
             netStream.Write(byteMsg, 0, byteMsg.Length);
             while(bWait)
             {
                if(netStream.DataAvailable)
                {
                    Thread.Sleep(50);
                    nCount = netStream.Read(m_In, 0, m_In.Length);
                    m_DataIn = System.DateTime.Now;
                    bWait = false;
                    byteOut = new byte[nCount];
                    for (int i = 0; i < nCount; i++)
                        byteOut[i] = m_In[i];
                    bRet = true;
                }

                TimeSpan ts = System.DateTime.Now.Subtract(dtStart);
                if (ts.Seconds >10)
                {
                    bWait = false;
                }
             }
           }
           catch
           {
              try
              {
                 netStream.Close();
                 tcpClient.Close();
              }
              catch (Exception)
              {
              }
           }
           return bRet; 
        }


        /// <summary>
        /// XOR of the first nLen bytes; the incoming cCRC is discarded. For 0x83, 0, 0, 0, 0x0B,
        /// 0xA0 the result is 0x28. An nLen beyond the array length throws.
        /// </summary>
        public void GetCrc(byte[] szString, ref byte cCRC, int nLen)
        {
            int x;

            cCRC = 0;
            for( x = 0; x <nLen; x++)
               cCRC = (byte)(cCRC^szString[x]);
        }
        /// <summary>
        /// Returns the MacAddress of the first adapter, in WMI Win32_NetworkAdapterConfiguration
        /// order, whose IPEnabled is true, with colons removed. It returns an empty string when
        /// none qualifies. Every object enumerated is disposed, including those after the match.
        /// </summary>
        private string GetMACAddress()
        {
            //create out management class object using the Win32_NetworkAdapterConfiguration class to get the attributes
            //of the network adapter
            System.Management.ManagementClass mgmt = new System.Management.ManagementClass("Win32_NetworkAdapterConfiguration");
            //create out ManagementObjectCollection to get the attributes with proerties.
            ManagementObjectCollection objCol = mgmt.GetInstances();
            string address = string.Empty;
            foreach (ManagementObject obj in objCol)
            {
                if (address == string.Empty)
                {
                    // only return MAC Address from first card  
                    if ((bool)obj["IPEnabled"] == true) address = obj["MacAddress"].ToString();
                }
                obj.Dispose();
            }
            address = address.Replace(":", "");
            return address;
        }

        /// <summary>
        /// Opens DaliMon.lic relative to the current directory. The file's first line must have at
        /// least 12 characters, and its first 12 must equal a string derived from the MAC address.
        /// The six MAC bytes are XOR-chained from a fixed seed and each result is written as two
        /// uppercase hex digits, so the comparison is case-sensitive.
        /// </summary>
        private bool Validate()
        {
            byte[] btMAC = new byte[6];
            int i;
            int j = 0;
            string sSeg;
            string sMac = GetMACAddress();
            string sCalcMac, sKey;
            try 
            {
                // If the file cannot be opened, m_Reader stays null, ReadKey returns an empty
                // string through its catch, and the length check returns false. An empty file
                // makes ReadLine return null, whose Length throws into the catch, which also
                // returns false.
                OpenTextToFile("DaliMon.lic");
                sKey = ReadKey();
                CloseTextToFile();
                if (sKey.Length < 12)
                   return false;
            }
            catch
            {
                return false;
            }
            
            sCalcMac = string.Empty;
            // This parsing sits outside the try, so a MAC string shorter than 12 characters or
            // with non-hex digits throws out of Validate.
            for(i=0; i<12; i+=2)
            {
               sSeg = sMac.Substring(i,2);
               btMAC[j] = Byte.Parse(sSeg, System.Globalization.NumberStyles.HexNumber);
               j++;
            }
            int key;
            key = 0x037;
            for (i=0; i<6; i++)
            {
               key = key^btMAC[i];
               btMAC[i] = Convert.ToByte(key);
               sCalcMac += btMAC[i].ToString("X2");
            }
            sKey = sKey.Substring(0, 12);
            if (sKey != sCalcMac )
               return false;

            
            return true;
        }

        /// <summary>
        /// Returns false instead of throwing when the file cannot be opened; Validate ignores the
        /// result and relies on ReadKey's fallback.
        /// </summary>
        private bool OpenTextToFile(string FullPath)
        {
            bool bRet = false;

            try
            {
                m_Reader = new StreamReader(FullPath);
                bRet = true;
            }
            catch
            {
                
            }

            return bRet;
        }


        /// <summary>
        /// Returns the first line, null at end of file, or an empty string if reading throws, as it
        /// does when m_Reader was never opened.
        /// </summary>
        private string ReadKey()
        { 
            string sRet;
            try
            {
               sRet = m_Reader.ReadLine();
            }
            catch
            {
               sRet = string.Empty;
            }
            return sRet;
        }


        /// <summary>
        /// Closes the reader; failures, such as a reader that was never opened, are swallowed and
        /// give false.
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
    }
}
