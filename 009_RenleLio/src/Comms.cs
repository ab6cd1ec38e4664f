/*
 * Turns device settings into DALI frames sent through the DrameDex.DaliSocket held in m_DaliSkt.
 * Most public methods go through enhancedSet, enhancedQuery or enhancedWrite, which load DTR, DTR1
 * and DTR2 with WriteDtrAll and then send one frame ending in the byte the code calls DeviceFamily
 * (0xdd or 0xde here). With enhanced addressing the target address travels in DTR1 as (address <<
 * 1) | 1 and the frame's own address byte is 0. For most settings a write puts the parameter
 * number in DTR2 and the value in DTR, while a read puts 254 in DTR2 and the parameter number in
 * DTR and returns byte 1 of the reply. The socket is the only shared state: Connect(string)
 * creates it and most members use it unchecked, and several multi-step settings depend on selector
 * writes being sent before the value they select.
 */
using System;

namespace RenleLio
{
    public class Comms
    {
        /// <summary>
        /// Result codes numbered DaliOk 0 through SocketError 4; the aliases below reuse those
        /// numbers, so an alias and its target compare equal and cannot both be case labels in one
        /// switch.
        /// </summary>
        public enum DaliReturn
        {
            DaliOk, DaliData, DaliNo, DaliError,
            SocketError,
            // The wizard's names for the same results
            daliReply = DaliData, daliSendFailed = DaliNo, daliUncertain = DaliError, daliInvalidData = SocketError,
            /// <summary>
            /// DALI_SUCCESS carries the value of DaliData, so IsOKDALI accepts it as well as
            /// DaliOk.
            /// </summary>
            DALI_SUCCESS = DaliData
        }

        /// <summary>Address types of a DALI frame, as DaliSocket numbers them.</summary>
        public enum CommsMode : byte
        {
            /// <summary>
            /// The hlFlag bytes this class passes to DaliSend use the same numbers as raw values: 0
            /// for the enhanced frames, 2 for addressed queries such as ReadDTR, 3 for the DTR
            /// loads.
            /// </summary>
            BROADCAST = 0, ADDRESS = 2, GEARSEND = 3
        }

        /// <summary>
        /// QueryEnhancedSlaveType casts a reply byte straight to this enum, so 0 to 5 map to these
        /// members in order, any other byte becomes an unnamed value, and the zeroed reply of a
        /// failed query reads as SINGLE_SLAVE.
        /// </summary>
        public enum SLAVE_TYPE
        {
            SINGLE_SLAVE,
            DOUBLE_SLAVE,
            ROTARY_SLAVE,
            AUDIO_SPEAKER,
            DISABLED,
            NOT_PRESENT
        }
     

        public enum SwitchType
        {
           SwitchtypeAction, SwitchtypeToggle, SwitchtypeDimmer, SwitchtypeMemoryDimmer, SwitchtypeMaintained, SwitchtypeIR, SwitchtypeSensor, SwitchtypeMaintainedSensor, SwitchtypeRotary, SwitchtypeMemoryRotary
        }


        /// <summary>
        /// The socket every frame goes through. Connect(string) creates it on demand; most members
        /// below dereference it without a null check, so they need it set first.
        /// </summary>
        public DrameDex.DaliSocket m_DaliSkt;
        public DaliComm.Dali232 m_DALI232;

        #region Comms
        /// <summary>
        /// Forwards to the socket's own DALI232, so it needs m_DaliSkt to be set.
        /// </summary>
        public DaliComm.Dali232 DALI232
        {
            get { return m_DaliSkt.DALI232; }
            set { m_DaliSkt.DALI232 = value; }
        }

        /// <summary>
        /// Held by the socket; IsConnected falls back to this flag when the socket is not open, and
        /// Disconnect clears it.
        /// </summary>
        public bool SerialPort
        {
            get { return m_DaliSkt.SerialPort; }
            set { m_DaliSkt.SerialPort = value; }
        }

        public byte DALILine
        {
            // Returns 0xff when no socket exists, and the setter does nothing then.
            get { byte Result = 0xff; if (m_DaliSkt != null) Result = m_DaliSkt.Loop; return Result; }
            set { if (m_DaliSkt != null) m_DaliSkt.Loop = value; }
        }

        public string IPAddress
        {
            // Empty string when no socket exists, and the setter is ignored then; Connect(string)
            // creates the socket and sets the address in one step.
            get { if (m_DaliSkt != null) return m_DaliSkt.IPAddress; else return string.Empty; }
            set { if (m_DaliSkt != null) m_DaliSkt.IPAddress = value; }
        }

        //CONNECT

        public bool Connect(string IPAddress)
        {
            // An existing socket is reused, so a later call only changes its address before
            // calling Open again.
            if (m_DaliSkt == null)
                m_DaliSkt = new DrameDex.DaliSocket();
            m_DaliSkt.IPAddress = IPAddress;
            return m_DaliSkt.Open();
        }

        public bool Connect()
        {
            // Opens with whatever address the socket already holds; m_DaliSkt is not created here,
            // so an earlier Connect(string) is needed.
            return m_DaliSkt.Open();
        }

        public bool IsConnected()
        {
            bool result = false;

            // Any exception, including the one from a null m_DaliSkt, is swallowed and leaves the
            // result false.
            try
            {
                result = m_DaliSkt.IsOpen();
                // A closed socket still counts as connected while the serial-port flag is set.
                if (!result)
                    result = SerialPort;
            }
            catch (Exception) { }

            return result;
        }

        //DISCONNECT

        public void Disconnect()
        {
            // Clearing SerialPort after closing stops IsConnected from reporting true through its
            // serial fallback.
            m_DaliSkt.Close();
            SerialPort = false;
        }


        #endregion


        #region Basic Read/Write
        /// <summary>
        /// Sends hlFlag 3 with 0xa3 as the address byte and the data as the second byte; the reply
        /// array is discarded.
        /// </summary>
        public void WriteDTR(byte btData)
        {
            byte[] btMsg = new byte[3];
            m_DaliSkt.DaliSend(0x03, 0xa3, false, btData, out btMsg);
        }

        /// <summary>
        /// Same frame shape as WriteDTR with 0xc3; WriteDtrAll routes the encoded target address
        /// through here.
        /// </summary>
        public void WriteDTR1(byte btData)
        {
            byte[] btMsg = new byte[3];
            m_DaliSkt.DaliSend(0x03, 0xc3, false, btData, out btMsg);
        }

        /// <summary>
        /// Same frame shape with 0xc5; the enhanced helpers put their command or read marker here.
        /// </summary>
        public void WriteDTR2(byte btData)
        {
            byte[] btMsg = new byte[3];
            m_DaliSkt.DaliSend(0x03, 0xc5, false, btData, out btMsg);
        }

        /// <summary>
        /// Sends hlFlag 2 to Addr with 0x98 and succeeds only when DaliSend returns a positive
        /// count and the reply's first byte is nonzero; otherwise Data stays 0 and the result is
        /// false.
        /// </summary>
        public bool ReadDTR(byte Addr, out byte Data)
        {
            byte[] btMsg = new byte[3];
            bool Result = false;

            Data = 0;
            if (m_DaliSkt.DaliSend(0x02, Addr, false, 0x98, out btMsg) > 0)
            {
                if (btMsg[0] != 0)
                {
                    Data = btMsg[1];
                    Result = true;
                }
            }

            return Result;
        }

        /// <summary>
        /// Ignores the reply's first byte, so a returned 0 cannot be told apart from a send that
        /// DaliSend reported as failed.
        /// </summary>
        public byte ReadDTR(byte Addr)
        {
            byte[] btMsg = new byte[3];

            if (m_DaliSkt.DaliSend(0x02, Addr, false, 0x98, out btMsg) > 0)
            {
                return btMsg[1];
            }

            return 0;
        }

        /// <summary>
        /// Same exchange as ReadDTR with 0x9c; returns 0 when DaliSend returns zero or less.
        /// </summary>
        public byte ReadDTR1(byte Addr)
        {
            byte[] btMsg = new byte[3];

            if (m_DaliSkt.DaliSend(0x02, Addr, false, 0x9c, out btMsg) > 0)
            {
                return btMsg[1];
            }

            return 0;
        }

        /// <summary>
        /// Same exchange with 0x9d and the same zero-on-failure rule.
        /// </summary>
        public byte ReadDTR2(byte Addr)
        {
            byte[] btMsg = new byte[3];

            if (m_DaliSkt.DaliSend(0x02, Addr, false, 0x9d, out btMsg) > 0)
            {
                return btMsg[1];
            }

            return 0;
        }
        #endregion


        #region Identify
        /// <summary>
        /// Enhanced command 0xa2 to bAddr with DTR left as it was (-2); the reply value is dropped.
        /// </summary>
        public void Identify(byte bAddr)
        {
            byte DeviceFamily = 0xdd;
            enhancedSet(0xa2, bAddr, DeviceFamily, -2, true);
        }

        #endregion

        #region clear selection
        /// <summary>
        /// Broadcast form of 0xa4: address 0xff becomes (0xff &lt;&lt; 1) | 1 = 0x1ff in DTR1,
        /// which WriteDTR1 narrows to 0xff.
        /// </summary>
        public void SelectionClear()
        {
            enhancedSet(0xa4, 0xff, 0xdd, -2, true, false);
        }

        #endregion

        #region select next
        public byte SelectionFind()
        {
            // enhancedSet returns -2 on an exception or a null reply, and this cast turns -2 into
            // 254, so 254 here can mean failure as well as a real reply of 254.
            byte bDev = (byte) enhancedSet(0xa3, 0xff, 0xdd, -2, true, false);

            return bDev;

        }

        #endregion

        #region utility functions

        /// <summary>
        /// Loads DTR, then DTR1, then DTR2, skipping any argument below zero; callers pass -2 to
        /// leave a register unchanged. Values are narrowed to a byte, so 0x1ff goes out as 0xff.
        /// </summary>
        private void WriteDtrAll(int Dtr, int Dtr1, int Dtr2)
        {
            if (Dtr > -1)
                WriteDTR((byte)Dtr);
            if (Dtr1 > -1)
                WriteDTR1((byte)Dtr1);
            if (Dtr2 > -1)
                WriteDTR2((byte)Dtr2);
        }

        #endregion

        #region enhancedQuery



        /// <summary>
        /// Loads the three registers and sends one frame, returning the raw reply whose byte 0 is a
        /// header and byte 1 the value. Enhanced mode puts the encoded address in DTR1 and sends
        /// address byte 0; plain mode puts the raw address in DTR1 and in the frame. bDup repeats
        /// the frame.
        /// </summary>
        byte[] enhancedQuery(int dtr2_command_number,
            int dtr1_deviceAddress,
            int deviceFamily,
            int dtr,
            bool enhanced,
            bool bDup = false)
        {
            byte[] btMsg = new byte[3];
            byte hlFlag, byte1;
            ushort wtmp;
            byte DeviceFamily;


            byte1 = 0;

            DeviceFamily = (byte)deviceFamily;

            try
            {
                if (enhanced == true)
                {
                    // Example: address 5 gives DTR1 = 11 (0x0b); 0xff gives 0x1ff, sent as 0xff;
                    // -2 gives -3, which WriteDtrAll skips, leaving DTR1 as it was.
                    WriteDtrAll(dtr, (dtr1_deviceAddress << 1) | 1, dtr2_command_number);
                    hlFlag = 0;
                }
                else
                {
                    WriteDtrAll(dtr, dtr1_deviceAddress, dtr2_command_number);

                    // Addresses 0 to 63 take hlFlag 2 and anything higher, such as broadcast 0xff,
                    // takes hlFlag 0; the frame's address byte is the raw address either way.
                    if (dtr1_deviceAddress > 63)
                    {
                        hlFlag = 0;
                        byte1 = (byte)dtr1_deviceAddress;
                    }
                    else
                    {
                        hlFlag = 2;
                        byte1 = (byte)dtr1_deviceAddress;
                    }
                }
            
                m_DaliSkt.DaliSend(hlFlag, byte1, false, DeviceFamily, out btMsg);

                // The repeated frame overwrites btMsg, so only the second reply is returned.
                if (bDup)
                 m_DaliSkt.DaliSend(hlFlag, byte1, false, DeviceFamily, out btMsg);

                // Indexing the reply throws if DaliSend left btMsg null or shorter than two bytes;
                // the catch then returns the zeroed array, so callers reading bytes 0 and 1 get 0
                // instead of an exception.
                wtmp = btMsg[1];
            }

            catch (Exception) { btMsg = NullQueryResult(); }

            return btMsg;
        }

        /// <summary>
        /// Failure reply with every byte 0; the zero header makes QueryAddressEnhanced and
        /// SwitchTimingRead see no data, and QueryEnhancedDTR and QueryAdvancedValue report
        /// SocketError.
        /// </summary>
        private byte[] NullQueryResult()
        {
            byte[] btMsg = new byte[3];
            btMsg[0] = 0;

            btMsg[1] = 0;
            btMsg[2] = 0;

            return btMsg;
        }


        #endregion

        #region enhancedSet

        /// <summary>
        /// Sends like enhancedQuery but returns reply byte 1 as an int, or -2 when DaliSend throws
        /// or leaves the reply null. The plain path never writes DTR1 and sends the raw address
        /// with hlFlag 2 whatever its value, with no split at 63.
        /// </summary>
        int enhancedSet(int dtr2_command_number,
                    int dtr1_deviceAddress,
                    int deviceFamily,
                    int dtr,
                    bool enhanced,
                    bool bDup = false)
        {
        byte [] btMsg = new byte[3];
			byte hlFlag, byte1 = 0;
			int iTemp = -2;
			byte DeviceFamily;
			

			DeviceFamily = (byte)deviceFamily;

            try
            {
                if (enhanced == true)
                {
                    WriteDtrAll(dtr, (dtr1_deviceAddress << 1) | 1, dtr2_command_number);
                    DeviceFamily = (byte)deviceFamily;
                    hlFlag = 0;
                }
                else
                {
                    WriteDtrAll(dtr, -2, dtr2_command_number);
                    hlFlag = 2;
                    DeviceFamily = (byte)deviceFamily;
                    byte1 = (byte)dtr1_deviceAddress;
                }

                m_DaliSkt.DaliSend(hlFlag, byte1, false, DeviceFamily, out btMsg);

                if (bDup)
                    m_DaliSkt.DaliSend(hlFlag, byte1, false, DeviceFamily, out btMsg);

                // A null reply leaves iTemp at -2, the same value an exception produces.
                if (btMsg != null)
                {
                    iTemp = (int)btMsg[1];

                }
                
            }

            catch (Exception) { iTemp = -2; }

			
			return iTemp;
		}

        /// <summary>
        /// Sends exactly as enhancedSet but returns the reply array; an exception gives the zeroed
        /// NullQueryResult array, while a null reply from DaliSend is returned as null.
        /// </summary>
        byte[] enhancedWrite(int dtr2_command_number,
            int dtr1_deviceAddress,
            int deviceFamily,
            int dtr,
            bool enhanced,
        bool bDup = false)
        {
            byte[] btMsg = new byte[3];
			byte hlFlag, byte1;
			byte DeviceFamily;

			
			byte1 = 0;
			
			

            DeviceFamily = (byte)deviceFamily;
            try
            {
                if (enhanced == true)
                {
                    WriteDtrAll(dtr, (dtr1_deviceAddress << 1) | 1, dtr2_command_number);

                    DeviceFamily = (byte)deviceFamily;
                    hlFlag = 0;
                }
                else
                {
                    WriteDtrAll(dtr, -2, dtr2_command_number);
                    hlFlag = 2;
                    DeviceFamily = (byte)deviceFamily;
                    byte1 = (byte)dtr1_deviceAddress;
                }

                m_DaliSkt.DaliSend(hlFlag, byte1, false, DeviceFamily, out btMsg);
                if (bDup)
                    m_DaliSkt.DaliSend(hlFlag, byte1, false, DeviceFamily, out btMsg);

                if (btMsg != null)
                {
                    byte tmp = btMsg[1];

                }

            }

            catch (Exception) { btMsg = NullQueryResult(); }

			
			return btMsg;
		}

        

    /// <summary>
    /// Enhanced set with DTR1 = (group &lt;&lt; 1) | 1 | 0x80, so group 3 gives 0x87, the byte
    /// DecodeTarget shows as G:04 and DecodeSelect turns back into 3. Returns reply byte 1, or -2
    /// on a null reply; exceptions are not caught.
    /// </summary>
    int enhancedSetGroup(int dtr2_command_number,
		int dtr1_deviceAddress,
		int deviceFamily,
		int dtr)
    {
        byte[] btMsg = new byte[3];
        byte hlFlag, byte1 = 0;
			int iTemp = -2;
			byte DeviceFamily;

            WriteDtrAll(dtr, (dtr1_deviceAddress << 1) | 1 | 0x80, dtr2_command_number);
			
			DeviceFamily = (byte)deviceFamily;
    			hlFlag = 0;

                m_DaliSkt.DaliSend(hlFlag, byte1, false, DeviceFamily, out btMsg);


            if (btMsg != null)
    		{
                iTemp = btMsg[1];


    		}

			
			return iTemp;
		}

        #endregion

        #region switch function
        public byte SwitchFunctionRead(byte bAddress, bool bExtended, byte bProfile)
        {
    		// Profile 1 gives 0xc9. The sum is cast to a byte, so totals above 255 keep only their
    		// low eight bits.
    		byte DTR2 = (byte)(0xc8 + bProfile);
            int returnVal;
            byte DeviceFamily = 0xdd;
            // The local named DTR2 is passed in the dtr position and lands in DTR, while 254 goes
            // to DTR2. Example: profile 1 at address 5, enhanced, loads DTR 0xc9, DTR1 0x0b and
            // DTR2 0xfe, then sends address byte 0 with family 0xdd.
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            return (byte) returnVal;
    	}

        /// <summary>
        /// Write form of the same slot: 0xc8 + bProfile goes into DTR2 and the value into DTR, the
        /// reverse of SwitchFunctionRead.
        /// </summary>
        public void SwitchFunctionWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(0xc8 + bProfile);
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }

        /// <summary>
        /// Sends the raw mode byte to parameter 0x2c; the bit layout is the one the boolean
        /// overload builds.
        /// </summary>
        public void WriteSwitchSensorMode(byte bAddress, bool bExtended, byte mode)
        {
            byte DTR2 = (byte)(0x2c);
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, mode, bExtended);
        }

        /// <summary>
        /// Presence flags fill bits 0 to 3 and a set bit 4 to 7 means that input is not inverted.
        /// Example: only isPresence1 and isInverted2 true gives 128 + 64 + 16 + 1 = 209 (0xd1).
        /// </summary>
        public void WriteSwitchSensorMode(byte bAddress, bool bExtended, bool isPresence1, bool isPresence2, bool isPresence3, bool isPresence4, 
            bool isInverted1, bool isInverted2, bool isInverted3, bool isInverted4)
        {
            byte mode = 0;

            mode |= (byte)(!isInverted4 ? 128 : 0);
            mode |= (byte)(!isInverted3 ? 64 : 0);
            mode |= (byte)(!isInverted2 ? 32 : 0);
            mode |= (byte)(!isInverted1 ? 16 : 0);
            mode |= (byte)(isPresence4 ? 8 : 0);
            mode |= (byte)(isPresence3 ? 4 : 0);
            mode |= (byte)(isPresence2 ? 2 : 0);
            mode |= (byte)(isPresence1 ? 1 : 0);

            byte DTR2 = (byte)(0x2c);
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, mode, bExtended);
        }

        /// <summary>
        /// Reads parameter 0x2c with the 254 read pattern; a failed query gives 0.
        /// </summary>
        public void ReadSwitchSensorMode(byte bAddress, bool bExtended, out byte mode)
        {
            
            int returnVal;
            byte DTR2 = (byte)(0x2c);
            byte DeviceFamily = 0xdd;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            mode=(byte)returnVal;
        }

        /// <summary>
        /// Unpacks the layout built by the packing overload; a cleared upper bit reports inversion,
        /// so a failed read (0) shows no presence and all four inputs inverted.
        /// </summary>
        public void ReadSwitchSensorMode(byte bAddress, bool bExtended, 
            out bool isPresence1, out bool isPresence2, out bool isPresence3, out bool isPresence4, 
            out bool isInverted1, out bool isInverted2, out bool isInverted3, out bool isInverted4)
        {
            
            int returnVal;
            byte DTR2 = (byte)(0x2c);
            byte DeviceFamily = 0xdd;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            isPresence1 = (returnVal & 1) == 1;
            isPresence2 = (returnVal >> 1 & 1) == 1;
            isPresence3 = (returnVal >> 2 & 1) == 1;
            isPresence4 = (returnVal >> 3 & 1) == 1;
            isInverted1 = (returnVal >> 4 & 1) == 0;
            isInverted2 = (returnVal >> 5 & 1) == 0;
            isInverted3 = (returnVal >> 6 & 1) == 0;
            isInverted4 = (returnVal >> 7 & 1) == 0;

        }

        #endregion

        #region Sensor profile functions
        /// <summary>
        /// Sensor-side settings use family byte 0xde in place of 0xdd, with the same read and write
        /// patterns; this one writes 0 to parameter 177.
        /// </summary>
        public void EnableSensorControl(byte bAddress, bool bExtended)
        {
            byte DTR2 = 177;
            byte DTR = 0;

            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, DTR, bExtended);
        }

        /// <summary>
        /// Parameter 232 + bProfile, so profile 2 reads 234; bExtended picks enhanced or plain
        /// addressing.
        /// </summary>
        public byte SensorModeRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(232 + bProfile);
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorModeWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(232 + bProfile);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }

        /// <summary>
        /// Parameter 168 + bProfile, always with enhanced addressing.
        /// </summary>
        public byte SensorModeWarningRead(byte bAddress, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(168 + bProfile);  
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, true);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorModeWarningWrite(byte bAddress, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(168 + bProfile);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, true);
        }

        /// <summary>
        /// Parameter 158, read and written with enhanced addressing only.
        /// </summary>
        public byte SensorPingRead(byte bAddress)
        {
            int returnVal;
            byte DTR2 = 158;
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, true);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorPingWrite(byte bAddress, byte byteValue)
        {
            byte DTR2 = 158;
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, true);
        }

        /// <summary>
        /// Parameter 212 + bProfile; the write below uses the same slot.
        /// </summary>
        public byte SensorPowerOnActionRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(212 + bProfile);
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorPowerOnActionWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(212 + bProfile);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }

        /// <summary>
        /// Parameter 236 + bProfile, directly above the 232 block used by SensorModeRead.
        /// </summary>
        public byte SensorReceivedOffRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(236 + bProfile);
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorReceivedOffWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(236 + bProfile);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }

        /// <summary>
        /// Parameter 240 + bProfile.
        /// </summary>
        public byte SensorReceivedOnRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(240 + bProfile);
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorReceivedOnWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(240 + bProfile);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }

        /// <summary>
        /// Parameter 189 on family 0xde with enhanced addressing.
        /// </summary>
        public byte PELuxFollowingRead(byte bAddress)
        {
            int returnVal;
            byte DTR2 = (byte)(189);
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, true);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void PELuxFollowingWrite(byte bAddress, byte byteValue)
        {
            byte DTR2 = (byte)(189);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, true);
        }

        /// <summary>
        /// Parameter 162 on family 0xde.
        /// </summary>
        public byte SensorPermissonsRead(byte bAddress)
        {
            int returnVal;
            byte DTR2 = (byte)(162);
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, true);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorPermissonsWrite(byte bAddress, byte byteValue)
        {
            byte DTR2 = (byte)(162);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, true);
        }


        /// <summary>
        /// Parameter 166 on family 0xde.
        /// </summary>
        public byte SensorListenOfWhenOffRead(byte bAddress)
        {
            int returnVal;
            byte DTR2 = (byte)(166);
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, true);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorListenOfWhenOffWrite(byte bAddress, byte byteValue)
        {
            byte DTR2 = (byte)(166);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, true);
        }


        /// <summary>
        /// Parameter 156 on family 0xde.
        /// </summary>
        public byte SensorWaitTillOffRead(byte bAddress)
        {
            int returnVal;
            byte DTR2 = (byte)(156);
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, true);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorWaitTillOffWrite(byte bAddress, byte byteValue)
        {
            byte DTR2 = (byte)(156);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, true);
        }

        /// <summary>
        /// Parameter 195 + bProfile with addressing fixed to enhanced through ext.
        /// </summary>
        public byte SensorPIRSensitivityRead(byte bAddress, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(195 + bProfile);
            byte DeviceFamily = 0xde;
            bool ext = true;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, ext);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorPIRSensitivityWrite(byte bAddress, byte bProfile, byte byteValue)
        {
            bool ext = true;
            byte DTR2 = (byte)(195 + bProfile);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2,  bAddress, DeviceFamily, byteValue, ext);
        }


        /// <summary>
        /// Profiled sensor blocks sit four apart (208, 212, 216, 220, 224, 228, 232, 236, 240), so
        /// a bProfile of 4 or more lands on the next block's slot: override with profile 4 is 212,
        /// power-on action for profile 0.
        /// </summary>
        public byte SensorOverrideRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(208 + bProfile);
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorOverrideWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(208 + bProfile);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }

        
        /// <summary>
        /// Parameter 220 + bProfile on family 0xde; the switch LED brightness methods use 220 +
        /// bProfile on family 0xdd.
        /// </summary>
        public byte SensorIdleOffRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(220 + bProfile);
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorIdleOffWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(220 + bProfile);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }

        /// <summary>
        /// Parameter 224 + bProfile.
        /// </summary>
        public byte SensorDetectionActionRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(224 + bProfile);
            byte DeviceFamily = 0xde;
           byte[] btResult = enhancedQuery(254,  bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorDetectionActionWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(224 + bProfile);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }


        /// <summary>
        /// Parameter 159 with enhanced addressing.
        /// </summary>
        public byte SensorPowerOnModeRead(byte bAddress)
        {
            int returnVal;
            byte DTR2 = 159;
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, true);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorPowerOnModeWrite(byte bAddress, byte byteValue)
        {
            byte DTR2 = 159;
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, true);
        }


        /// <summary>
        /// Parameter 228 + bProfile on family 0xde.
        /// </summary>
        public byte SensorOnLevelRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(228 + bProfile);
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];


            return (byte)returnVal;
        }

        public void SensorOnLevelWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(228 + bProfile);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }

        /// <summary>
        /// Parameter 216 + bProfile.
        /// </summary>
        public byte SensorIdleOffTimeRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(216 + bProfile);
            byte DeviceFamily = 0xde;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SensorIdleOffTimeWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(216 + bProfile);
            byte DeviceFamily = 0xde;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }
        #endregion

        #region Switch fuctions
        /// <summary>
        /// Writes btSwitch to parameter 198; SwitchRunSequence writes 0 to the same parameter
        /// before its run command.
        /// </summary>
        public void SwitchSelectSet(byte bAddress, bool bExtended, byte btSwitch)
        {
            byte DTR2 = 198;
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, btSwitch, bExtended);
        }

        /// <summary>
        /// Targets go to 228 + Profile, then +4, +8 and +12, so profile 1 uses 229, 233, 237 and
        /// 241 on family 0xdd. Each is a separate exchange and enhancedSet catches its own
        /// exceptions, so one failure does not stop the rest.
        /// </summary>
        public void SensorTargetsWrite(byte bAddress, byte Profile, bool bExtended, byte bTarget1, byte bTarget2, byte bTarget3, byte bTarget4)
        {
            byte DTR2 = 228;
            DTR2 += Profile;
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, bTarget1, bExtended);
            DTR2 += 4;
            enhancedSet(DTR2, bAddress, DeviceFamily, bTarget2, bExtended);
            DTR2 += 4;
            enhancedSet(DTR2, bAddress, DeviceFamily, bTarget3, bExtended);
            DTR2 += 4;
            enhancedSet(DTR2, bAddress, DeviceFamily, bTarget4, bExtended);
        }

        /// <summary>
        /// Reads the four slots SensorTargetsWrite writes; a failed read stores 0, since byte 1 of
        /// the zeroed reply is used unconditionally.
        /// </summary>
        public void SensorTargetsRead(byte bAddress, byte Profile, bool bExtended, ref byte bTarget1, ref byte bTarget2, ref byte bTarget3, ref byte bTarget4)
        {
            byte DTR2 = 228;
            DTR2 += Profile;
            byte DeviceFamily = 0xdd;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            bTarget1 = btResult[1];
            DTR2 += 4;
            btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended); 
            bTarget2 = btResult[1];
            DTR2 += 4;
            btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            bTarget3 = btResult[1];
            DTR2 += 4;
            btResult = enhancedQuery(254,bAddress, DeviceFamily, DTR2, bExtended);
            bTarget4 = btResult[1];
        }



        /// <summary>
        /// Parameter 248 + bProfile.
        /// </summary>
        public byte SwitchAdvancedFunctionRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(248 + bProfile);
            byte DeviceFamily = 0xdd;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SwitchAdvancedFunctionWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(248 + bProfile);
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }

        /// <summary>
        /// Parameter 220 + bProfile on family 0xdd.
        /// </summary>
        public byte SwitchLEDBrightnessRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(220 + bProfile);
            byte DeviceFamily = 0xdd;  
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SwitchLEDBrightnessWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(220 + bProfile);
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }



        /// <summary>
        /// Parameter 130 with enhanced addressing.
        /// </summary>
        public void SwitchSequenceMinsSecWrite(byte bAddress, byte byteValue)
        {
            byte DTR2 = 130;
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, true);
        }

        public byte SwitchSequenceMinsSecRead(byte bAddress)
        {
            int returnVal;
            byte DTR2 = 130;
            byte DeviceFamily = 0xdd;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, true);
            returnVal = btResult[1];


            return (byte)returnVal;
        }

        /// <summary>
        /// Same parameter 130 as the two-argument overload, with the addressing mode taken from
        /// bExtended.
        /// </summary>
        public void SwitchSequenceMinsSecWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = 130;
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }

        /// <summary>
        /// Parameter 141 with enhanced addressing.
        /// </summary>
        public byte SwitchOverrideSequenceRead(byte bAddress)
        {
            int returnVal;
            byte DTR2 = 141;
            byte DeviceFamily = 0xdd;
            bool ext = true;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, ext);
            returnVal = btResult[1];


            return  (byte)returnVal;
        }

        public void SwitchOverrideSequenceWrite(byte bAddress, byte byteValue)
        {
            byte DTR2 = 141;
            byte DeviceFamily = 0xdd;
            bool ext = true;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, ext);
        }


        /// <summary>
        /// Parameter 181 with enhanced addressing.
        /// </summary>
        public byte SwitchSequenceTriggerRead(byte bAddress)
        {
            int returnVal;
            byte DTR2 = 181;
            byte DeviceFamily = 0xdd;
            bool ext = true;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, ext);
            returnVal = btResult[1];


            return (byte)returnVal;

        }

        public void SwitchSequenceTriggerWrite(byte bAddress, byte byteValue)
        {
            byte DTR2 = 181;
            byte DeviceFamily = 0xdd;
            bool ext = true;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, ext);
        }

        /// <summary>
        /// Parameter 93 with enhanced addressing.
        /// </summary>
        public byte SwitchLedColorRead(byte bAddress)
        {
            int returnVal;
            byte DTR2 = 93;
            byte DeviceFamily = 0xdd;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, true);
            returnVal = btResult[1];


            return (byte)returnVal;
        }

        public void SwitchLedColorWrite(byte bAddress, byte byteValue)
        {
            byte DTR2 = 93;
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, true);
        }



        /// <summary>
        /// Parameter 224 + bProfile on family 0xdd.
        /// </summary>
        public byte SwitchLEDModeRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(224 + bProfile);
            byte DeviceFamily = 0xdd;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];


            return (byte)returnVal;
        }

        public void SwitchLEDModeWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte DTR2 = (byte)(224 + bProfile);
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }



        /// <summary>
        /// Parameter 191 on family 0xdd.
        /// </summary>
        public void SwitchEnableOnandUpWrite(byte bAddress, byte bEnable)
        {
            byte DTR2 = 191;
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, bEnable, true);
        }

        public void SwitchEnableOnandUpRead(byte bAddress, out byte btEnable)
        {
            byte DTR2 = 191;
            byte DeviceFamily = 0xdd;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, true);
            btEnable = btResult[1];
        }


        /// <summary>
        /// Parameter 140 on family 0xdd.
        /// </summary>
        public void SwitchEnhancedToggleResetWrite(byte bAddress, byte bEnable)
        {
            byte DTR2 = 140;
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, bEnable, true);
        }

        public void SwitchEnhancedToggleResetRead(byte bAddress, out byte btEnable)
        {
            byte DTR2 = 140;
            byte DeviceFamily = 0xdd;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, true);
            btEnable = btResult[1];
        }


        public byte SwitchActionRead(byte bAddress, bool  bExtended, byte btProfile, byte btSwitch)
        {
            int returnVal;
            // Example: btProfile 1 and btSwitch 2 give 204 + 1 + 8 = 213; profiles 0 to 3 with
            // switches 0 to 3 span 204 to 219, just below the LED brightness block at 220.
            byte DTR2 = (byte)(204 + btProfile + (btSwitch * 4));
            byte DeviceFamily = 0xdd;
            byte[] btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void SwitchActionWrite(byte bAddress, bool bExtended, byte btProfile, byte btSwitch, byte byteValue)
        {
            byte DTR2 = (byte)(204 + btProfile + (btSwitch * 4));
            byte DeviceFamily = 0xdd;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, bExtended);
        }

        /// <summary>
        /// Parameter 183 + btProfile, directly below the 187 block of the override-time methods.
        /// </summary>
        public byte SwitchSequenceOverrideModeRead(byte bAddress, byte btProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(183 + btProfile);
            byte[] btResult;
            byte DeviceFamily = 0xdd;
            bool ext = true;
            btResult = enhancedQuery(254, bAddress , DeviceFamily, DTR2, ext);
            returnVal = btResult[1];

            return (byte)returnVal;

        }

        public void SwitchSequenceOverrideModeWrite(byte bAddress, byte btProfile, byte byteValue)
        {
            byte DTR2 = (byte)(183 + btProfile);
            byte DeviceFamily = 0xdd;
            bool ext = true;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, ext);
        }

        /// <summary>
        /// Parameter 187 + btProfile; profile 3 reaches 190, and 191 is the on-and-up setting.
        /// </summary>
        public byte SwitchSequenceOverrideTimeRead(byte bAddress, byte btProfile)
        {
            int returnVal;
            byte DTR2 = (byte)(187 + btProfile);
            byte[] btResult;
            byte DeviceFamily = 0xdd;
            bool ext = true;
            btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, ext);
            returnVal = btResult[1];


            return (byte)returnVal;
        }

        public void SwitchSequenceOverrideTimeWrite(byte bAddress, byte btProfile, byte byteValue)
        {
            byte DTR2 = (byte)(187 + btProfile);
            byte DeviceFamily = 0xdd;
            bool ext = true;
            enhancedSet(DTR2, bAddress, DeviceFamily, byteValue, ext);
        }
        #endregion

        #region QueryBallastExtended


        /// <summary>
        /// Sends command 145 directly in DTR2 with DTR untouched, and returns the whole reply so
        /// the caller can inspect the header byte.
        /// </summary>
        public byte[] QueryBallastExtended(byte bAddress, bool bExtended)
        {
            byte DTR2 = 145;
            byte[] btResult;
            byte DeviceFamily = 0xdd;
            btResult = enhancedQuery(DTR2, bAddress, DeviceFamily, -2, bExtended);
            return btResult;
        }

        public bool QueryAddressEnhanced(byte bAddress)
        {
            byte DTR2 = 145;
            byte[] btResult;
            byte DeviceFamily = 0xdd;
            bool Result = false;

            btResult = enhancedQuery(DTR2, bAddress, DeviceFamily, -2, true);
            try
            {
                // A header whose low two bits are 1, the value CalcDaliReturn maps to DaliData,
                // counts as a device answering at bAddress; any other header, including the zeroed
                // failure reply, gives false.
                Result = ((btResult[0] & 3) == 1);
            }
            catch (Exception) { }


            return Result;
        }
        #endregion

        #region inhibit functions
        /// <summary>
        /// Loads only DTR1 with 187, skipping DTR and DTR2, then sends the frame (0, 0xff, 0xdd)
        /// twice in a row without looking at the replies.
        /// </summary>
        public void PreProgramExtended()
        {
            byte DTR = 187;
            byte[] btMsg = new byte[3];

            WriteDtrAll(-2, DTR, -2);

            m_DaliSkt.DaliSend(0x00, 0xff, false, 0xdd, out btMsg);
            m_DaliSkt.DaliSend(0x00, 0xff, false, 0xdd, out btMsg);

        }

        /// <summary>
        /// Broadcast command 0xa0 sent twice with no pause between the sends.
        /// </summary>
        public void Inhibit()
        {
            enhancedSet(0xa0, 0xff, 0xdd, -2, true);
            enhancedSet(0xa0, 0xff, 0xdd, -2, true);
        }

        
        /// <summary>
        /// Blocks the calling thread for 100 ms between the two identical addressed commands.
        /// </summary>
        public void Inhibit(byte Addr)
        {
            enhancedSet(0xa0, Addr, 0xdd, -2, true);
            System.Threading.Thread.Sleep(100);
            enhancedSet(0xa0, Addr, 0xdd, -2, true);
        }

        /// <summary>
        /// One broadcast of 0xa1 with DTR unchanged; InhibitReset repeats it with DTR 0xff.
        /// </summary>
        public void IssueInhibitReset()
        {
            enhancedSet(0xa1, 0xff, 0xdd, -2, true);
        }

        /// <summary>
        /// Sends a reset each time IsAnyDeviceInhibited reports true, at most three times: errCount
        /// goes 1, 2, 3 and the break follows the third reset. If the query before that last reset
        /// returned DaliError, the connection is also closed.
        /// </summary>
        public void InhibitReset()
        {
            int errCount = 0;
            DaliReturn daliReturn;

            while (IsAnyDeviceInhibited(out daliReturn))
            {
                enhancedSet(0xa1, 0xff, 0xdd, 0xff, true);
                errCount++;
                if (errCount > 2)
                {
                    if (daliReturn == DaliReturn.DaliError)
                        Disconnect();
                    break;
                }
            }
        }

        /// <summary>
        /// Broadcast query 142 through the DaliReturn overload of enhancedWrite. Only DaliNo
        /// (header bits 2) means none inhibited, so SocketError and DaliError also return true and
        /// keep InhibitReset going until its cap.
        /// </summary>
        public bool IsAnyDeviceInhibited(out DaliReturn daliReturn)
        {
            byte DTR = 142;
            byte[] btMsg;
            daliReturn = enhancedWrite(DTR, 0xff, 0xdd, -2, out btMsg);

            if (daliReturn == DaliReturn.DaliNo)
                return false;
            return true;
        }

        /// <summary>
        /// Same rule with query 143; a failed exchange returns true.
        /// </summary>
        public bool IsAnyDeviceNotInhibited()
        {
            byte DTR = 143;
            byte[] btMsg;
            DaliReturn daliReturn = enhancedWrite(DTR, 0xff, 0xdd, -2, out btMsg);

            if (daliReturn == DaliReturn.DaliNo)
                return false;
            return true;
        }

        /// <summary>
        /// Takes the plain path: DTR 1, DTR1 0xff and DTR2 0x9f are loaded, and since 0xff is above
        /// 63 the frame goes with hlFlag 0 and address byte 0xff; the reply is ignored.
        /// </summary>
        public void EnableExtended()
        {
            enhancedQuery(0x9f, 0xff, 0xdd, 1, false);
        }
        #endregion

        #region Sensor PE and PIR functions

        /// <summary>
        /// Converts the lux target to a 16-bit count, fTarget / (nLevel / 65535), then splits it by
        /// truncation. Example: nLevel 1000 and fTarget 500 give 32767.5, so MSB = 127 and LSB =
        /// 255.
        /// </summary>
        public void SensorPELuxTargetWrite(byte bAddress, byte Profile, int nLevel, float fTarget)
        {
            byte DTR2 = (byte)(200 + Profile);
            byte LSB, MSB;
            float luxPerStep = (float)nLevel;
            luxPerStep = (float)(luxPerStep / 65535.0);

            float num = (float)((double)fTarget / (double)luxPerStep);
            MSB = (byte)((double)num / 256.0);
            LSB = (byte)((double)num - (double)MSB * 256.0);

            // Both bytes go to the same parameter DTR2; only the 0 or 1 written to parameter 199
            // just before tells the two writes apart, so each pair belongs together and in this
            // order.
            enhancedSet(199, bAddress, 222, 0, true);
            enhancedSet(DTR2, bAddress, 222, LSB, true);
            enhancedSet(199, bAddress, 222, 1, true);
            enhancedSet(DTR2, bAddress, 222, MSB, true);
        }

        /// <summary>
        /// Reads the low byte from 200 + Profile and the high byte from 204 + Profile, then scales
        /// high * 256 + low by nRange / 65535. Example: nRange 1000, low 255, high 127 gives 32767
        /// * 0.015259, about 500.
        /// </summary>
        public void SensorPELuxTargeRead(byte bAddress, byte Profile, int nRange, out float fTargetLux)
        {
            byte DTR2 = (byte)(200 + Profile);
            byte[] btResult;
            float HByte;
            float luxPerStep = (float)nRange;
            luxPerStep = (float)(luxPerStep / 65535.0);

            btResult = enhancedQuery(254, bAddress, 222, DTR2, true);
            fTargetLux = (float)btResult[1];
            btResult = enhancedQuery(254, bAddress, 222, DTR2 + 4, true);
            HByte = (float)btResult[1];
            HByte = (HByte * 256);
            HByte = (HByte) + fTargetLux;

            fTargetLux = luxPerStep * HByte;
        }



        /// <summary>
        /// Fixed scale of 1000 over 65536 counts. Example: fTarget 100 gives 6553.6 counts, so
        /// HighByte 25 and LowByte 153.
        /// </summary>
        public void SensorLuxTwiligthOnTargetWrite(byte bAddress, float fTarget)
        {
            byte LowByte, HighByte;
            byte DTR2 = 184;
            float luxPerStep = (float)1000;
            luxPerStep = (float)(luxPerStep / 65536.0);


            float num = (float)((double)fTarget / (double)luxPerStep);
            HighByte = (byte)((double)num / 256.0);
            LowByte = (byte)((double)num - (double)HighByte * 256.0);

            enhancedSet(199, bAddress, 222, 0, true);
            enhancedSet(DTR2, bAddress, 222, LowByte, true);
            enhancedSet(199, bAddress, 222, 1, true);
            enhancedSet(DTR2, bAddress, 222, HighByte, true);
        }

        /// <summary>
        /// Writes 0 then 1 to parameter 199 before each read of 184, rebuilds high * 256 + low and
        /// scales by 1000 / 65536. Example: 25 and 153 give 6553, about 99.99.
        /// </summary>
        public void SensorLuxTwiligthOnRead(byte bAddress, out float fTargetLux)
        {
            byte DTR2 = 184;
            byte[] btResult;
            float HByte;
            float luxPerStep = (float)1000;
            luxPerStep = (float)(luxPerStep / 65536.0);

            enhancedSet(199, bAddress, 222, 0, true);
            btResult = enhancedQuery(254, bAddress, 222, DTR2, true);
            fTargetLux = (float)btResult[1];
            enhancedSet(199, bAddress, 222, 1, true);
            btResult = enhancedQuery(254, bAddress, 222, DTR2, true);
            HByte = (float)btResult[1];
            HByte = (HByte * 256);
            HByte = (HByte) + fTargetLux;

            fTargetLux = luxPerStep * HByte;
            // Convert.ToInt32 on a decimal rounds to the nearest whole number, midpoints to the
            // even one, so 99.99 comes back as 100.
            fTargetLux = Convert.ToInt32((decimal)fTargetLux);
        }



        /// <summary>
        /// Same conversion and 199 selection steps as the twilight-on write, on parameter 185.
        /// </summary>
        public void SensorLuxTwiligthOffTargetWrite(byte bAddress, float fTarget)
        {
            byte LowByte, HighByte;
            byte DTR2 = 185;
            float luxPerStep = (float)1000;
            luxPerStep = (float)(luxPerStep / 65536.0);


            float num = (float)((double)fTarget / (double)luxPerStep);
            HighByte = (byte)((double)num / 256.0);
            LowByte = (byte)((double)num - (double)HighByte * 256.0);

            enhancedSet(199, bAddress, 222, 0, true);
            enhancedSet(DTR2, bAddress, 222, LowByte, true);
            enhancedSet(199, bAddress, 222, 1, true);
            enhancedSet(DTR2, bAddress, 222, HighByte, true);
        }

        /// <summary>
        /// Same as the twilight-on read on parameter 185, including rounding to a whole number.
        /// </summary>
        public void SensorLuxTwiligthOffRead(byte bAddress, out float fTargetLux)
        {
            byte DTR2 = 185;
            byte[] btResult;
            float HByte;
            float luxPerStep = (float)1000;
            luxPerStep = (float)(luxPerStep / 65536.0);

            enhancedSet(199, bAddress, 222, 0, true);
            btResult = enhancedQuery(254, bAddress, 222, DTR2, true);
            fTargetLux = (float)btResult[1];
            enhancedSet(199, bAddress, 222, 1, true);
            btResult = enhancedQuery(254, bAddress, 222, DTR2, true);
            HByte = (float)btResult[1];
            HByte = (HByte * 256);
            HByte = (HByte) + fTargetLux;

            fTargetLux = luxPerStep * HByte;
            fTargetLux = Convert.ToInt32((decimal)fTargetLux);
        }


        /// <summary>
        /// Parameter 183 on family 0xde with enhanced addressing.
        /// </summary>
        public byte SensorPETwilightEnableRead(byte bAddress)
        {
            int returnVal;
            byte DTR2 = (byte)(183);
            byte[] btResult;
            bool ext = true;
            btResult = enhancedQuery(254, bAddress, 0xde, DTR2, ext);
            returnVal = btResult[1];


            return (byte)returnVal;
        }

        public void SensorPETwilightEnableWrite(byte bAddress, byte byteValue)
        {
            byte DTR2 = (byte)(183);
            bool ext = true;
            enhancedSet( DTR2, bAddress, 0xde, byteValue, ext);
        }


        /// <summary>
        /// Parameter 155 on family 0xde.
        /// </summary>
        public byte SensorPETwilightPirModeRead(byte bAddress)
        {
            int returnVal;
            byte DTR2 = (byte)(155);
            byte[] btResult;
            bool ext = true;
            btResult = enhancedQuery(254, bAddress, 0xde, DTR2, ext);
            returnVal = btResult[1];


            return (byte)returnVal;

        }

        public void SensorPETwilightPirModeWrite(byte bAddress, byte byteValue)
        {
            byte DTR2 = (byte)(155);
            bool ext = true;
            enhancedSet(DTR2, bAddress, 0xde, byteValue, ext);
        }


        /// <summary>
        /// Writes byteValue to parameter 43 on family 0xdd; PE_InvertAllc and PIR_ForcedWarnTime
        /// call it just before SetAdvancedSensorVariable.
        /// </summary>
        public void SetDTR3(byte bAddress, byte byteValue)
        {
            byte DTR2 = (byte)(43);
            enhancedSet(DTR2, bAddress, 0xdd, byteValue, true);
        }

        /// <summary>
        /// Parameter 53 on family 0xdd; GetAdvancedVariable reads the same slot.
        /// </summary>
        public void SetAdvancedVariable(byte bAddress, byte byteValue)
        {
            byte DTR2 = (byte)(53);
            enhancedSet(DTR2, bAddress, 0xdd, byteValue, true);
        }

        public byte GetAdvancedVariable(byte bAddress)
        {
            int returnVal;
            byte DTR2 = (byte)(53);
            byte[] btResult;

            btResult = enhancedQuery(254, bAddress, 0xdd, DTR2, true);
            returnVal = btResult[1];


            return (byte)returnVal;
        }

        /// <summary>
        /// Parameter 153 on family 0xde.
        /// </summary>
        public void SetAdvancedSensorVariable(byte bAddress, byte byteValue)
        {
            byte DTR2 = (byte)(153);
            enhancedSet(DTR2, bAddress, 0xde, byteValue, true);
        }

        /// <summary>
        /// Two separate enhanced sets to the same address: 0 through SetDTR3, then 253 to the
        /// advanced sensor variable.
        /// </summary>
        public void PE_InvertAllc(byte bAddress)
        {
            SetDTR3(bAddress, 0);
            SetAdvancedSensorVariable(bAddress, 253);
        }

        /// <summary>
        /// Same two-step form, with 13 as the SetDTR3 value and nValue as the variable.
        /// </summary>
        public void PIR_ForcedWarnTime(byte bAddress, byte nValue)
        {
            SetDTR3(bAddress, 13);
            SetAdvancedSensorVariable(bAddress, nValue);
        }

        /// <summary>
        /// Reads parameters 21 (low) and 22 (high) on family 222 and scales high * 256 + low by
        /// nRange / 65535, with no rounding.
        /// </summary>
        public void SensorPECurrentLux(byte bAddress, int nRange, out float fTargetLux)
        {
            byte[] btResult;
            float HByte;
            float luxPerStep = (float)nRange;
            luxPerStep = (float)(luxPerStep / 65535.0);

            btResult = enhancedQuery(254, bAddress, 222, 21, true);
            fTargetLux = (float)btResult[1];
            btResult = enhancedQuery(254, bAddress, 222, 22, true);
            HByte = (float)btResult[1];
            HByte = (HByte * 256);
            HByte = (HByte) + fTargetLux;

            fTargetLux = luxPerStep * HByte;

        }


        /// <summary>
        /// Range byte goes to parameter 253 on family 222.
        /// </summary>
        public void SensorPELuxRangeWrite(byte bAddress, byte bRange)
        {
            byte DTR2 = 253;

            enhancedSet(DTR2, bAddress, 222, bRange, true);
        }

        /// <summary>
        /// Returns the raw byte of parameter 253, the slot SensorPELuxRangeWrite sets.
        /// </summary>
        public void SensorPELuxTargeRead(byte bAddress, byte Profile, out byte btRange)
        {
            byte DTR2 = 253;
            byte[] btResult;



            btResult = enhancedQuery(254, bAddress, 222, DTR2, true);
            btRange = btResult[1];
        }

        /// <summary>
        /// Parameter 193 on family 222; SensorPEStepRateRead reads it back.
        /// </summary>
        public void SensorPEStepRateWrite(byte bAddress, byte bRange)
        {
            byte DTR2 = 193;

            enhancedSet(DTR2, bAddress, 222, bRange, true);
        }
        public void SensorPEStepRateRead(byte bAddress, out byte btRange)
        {
            byte DTR2 = 193;
            byte[] btResult;



            btResult = enhancedQuery(254, bAddress, 222, DTR2, true);
            btRange = btResult[1];
        }

        /// <summary>
        /// Parameter 192 on family 222.
        /// </summary>
        public void SensorPELightActionTimeWrite(byte bAddress, byte bRange)
        {
            byte DTR2 = 192;

            enhancedSet(DTR2, bAddress, 222, bRange, true);
        }
        public void SensorPELightActionTimeRead(byte bAddress, out byte btRange)
        {
            byte DTR2 = 192;
            byte[] btResult;



            btResult = enhancedQuery(254, bAddress, 222, DTR2, true);
            btRange = btResult[1];
        }

        /// <summary>
        /// Parameter 191 on family 222.
        /// </summary>
        public void SensorPELuxToleranceWrite(byte bAddress, byte bRange)
        {
            byte DTR2 = 191;

            enhancedSet(DTR2, bAddress, 222, bRange, true);
        }
        public void SensorPELuxToleranceRead(byte bAddress, out byte btRange)
        {
            byte DTR2 = 191;
            byte[] btResult;



            btResult = enhancedQuery(254, bAddress, 222, DTR2, true);
            btRange = btResult[1];
        }

        #endregion

        /// <summary>
        /// DaliNo, DaliError and SocketError count as failures; the aliases are covered through
        /// their shared values.
        /// </summary>
        public static bool IsOKDALI(DaliReturn status)
        {
            if (status == DaliReturn.DaliOk || status == DaliReturn.DaliData)
                return true;
            return false;
        }


        /// <summary>
        /// Maps the low two bits of a reply header: 0 gives SocketError, 1 DaliData, 2 DaliNo, 3
        /// DaliError. Example: header 0x06 has low bits 2 and gives DaliNo.
        /// </summary>
        DaliReturn CalcDaliReturn(byte Header)
        {
            DaliReturn dRes;
            byte Res = (byte)(Header & 3);
            if (Res == 0)
                dRes = DaliReturn.SocketError;
            else if (Res == 0)
                dRes = DaliReturn.DaliOk;
            else if (Res == 1)
                dRes = DaliReturn.DaliData;
            else if (Res == 2)
                dRes = DaliReturn.DaliNo;
            else
                dRes = DaliReturn.DaliError;

            return dRes;
        }

        /// <summary>
        /// Always enhanced addressing and no try/catch; returns the CalcDaliReturn result for the
        /// reply header, or DaliError for a null reply, while the reply itself comes back through
        /// btMsg.
        /// </summary>
        DaliReturn enhancedWrite(int dtr2_command_number,
            int dtr1_deviceAddress,
            int deviceFamily,
            int dtr,
            out byte[] btMsg,
            bool bDup = false)
        {
            btMsg = new byte[3];
            byte hlFlag, byte1;
            byte DeviceFamily;



            
            byte1 = 0;

            WriteDtrAll(dtr, (dtr1_deviceAddress << 1) | 1, dtr2_command_number);

            DeviceFamily = (byte)deviceFamily;
            hlFlag = 0;

            
            m_DaliSkt.DaliSend(hlFlag, byte1, false, DeviceFamily, out btMsg);

            if (bDup)
                m_DaliSkt.DaliSend(hlFlag, byte1, false, DeviceFamily, out btMsg);

            if (btMsg != null)
            { 
              return CalcDaliReturn(btMsg[0]);
            }
            else
              return DaliReturn.DaliError;

           
        }


        #region

        /// <summary>
        /// Sends command 0x99 directly; when the answer equals DeviceCode.DALI_CYVETIA_PIR it reads
        /// bank 0, location 8 and reports DeviceCode.DALI_CYVETIA_PE if that byte is 0x75. btResult
        /// keeps the first reply, not the memory read.
        /// </summary>
        public byte QueryEnhancedDeviceType(byte bAddress, bool bExtended, out byte[] btResult)
        {
            int returnVal;
            byte DTR2 = 0x99;
            byte DeviceVersion = 0;

            btResult = enhancedQuery(DTR2, bAddress, 0xdd, -2, bExtended);
            returnVal = btResult[1];

            if (returnVal == DeviceCode.DALI_CYVETIA_PIR)
            {
                QueryEnhancedMemory(bAddress, 0, 8, out DeviceVersion);
                if (DeviceVersion == 0x75)
                    returnVal = DeviceCode.DALI_CYVETIA_PE;


            }



            return (byte)returnVal;
        }
        /// <summary>
        /// Sets the bank with command 0x9d and the location with 0x9e, each carried in DTR through
        /// the byte[] overload of enhancedWrite and skipped when negative, then reads with 0xc5.
        /// The byte casts keep only the low eight bits of the bank and location.
        /// </summary>
        public byte QueryEnhancedMemory(byte bAddress, int nBank, int nLocation, out byte nResult)
        {
            byte DTR2;
            byte[] btResult;

            if (nBank >= 0)
            {
                DTR2 = (byte)0x9d;
                btResult = enhancedWrite(DTR2, bAddress, (byte)0xdd, (byte)nBank, true);
            }
            if (nLocation >= 0)
            {
                DTR2 = (byte)0x9e;
                btResult = enhancedWrite(DTR2, bAddress, (byte)0xdd, (byte)nLocation, true);
            }

            DTR2 = (byte)0xc5;
            btResult = enhancedQuery(DTR2, bAddress, (byte)0xdd, -2, true);
            nResult = btResult[1];

            return nResult;
        }
        /// <summary>
        /// Reads parameter 0x5e; SetEnhancedSlaveType writes the same slot from a raw byte.
        /// </summary>
        public SLAVE_TYPE QueryEnhancedSlaveType(byte bAddress, out byte[] btResult)
        {
            int returnVal;
            byte DTR2 = 0x5e;

            btResult = enhancedQuery(254, bAddress, (byte)0xdd, DTR2, true);
            returnVal = btResult[1];

            return (SLAVE_TYPE)returnVal;
        }
        public void SetEnhancedSlaveType(byte bAddress, byte btySlaveType)
        {
            byte DTR2 = 0x5e;
            enhancedSet(DTR2, bAddress, (byte)0xdd, btySlaveType, true);
        }

        /// <summary>
        /// Read pattern with 254 in DTR2 and 1 in DTR, so the count is parameter 1.
        /// </summary>
        public byte QuerySwitchCount(byte bAddress, bool bExtended, out byte[] btResult)
        {
            int returnVal;
            byte DTR2 = 254;
            btResult = enhancedQuery(DTR2, bAddress, 0xdd, 1, bExtended);
            returnVal = btResult[1];


            return (byte)returnVal;
        }

        /// <summary>
        /// Command 0xc0 sent directly with DTR untouched; QueryEnhancedGroupUpper uses 0xc1.
        /// </summary>
        public byte QueryEnhancedGroupLower(byte bAddress, bool bExtended, out byte[] btResult)
        {
            int returnVal;
            byte DTR2 = 0xc0;
            btResult = enhancedQuery(DTR2, bAddress, 0xdd, -2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public byte QueryEnhancedGroupUpper(byte bAddress, bool bExtended, out byte[] btResult)
        {
            int returnVal;
            byte DTR2 = 0xc1;
            btResult = enhancedQuery(DTR2, bAddress, 0xdd, -2, bExtended);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        /// <summary>
        /// Command 0x2a with DTR 2, a one-second block of the calling thread, then 0x2a with DTR 3;
        /// both results are dropped.
        /// </summary>
        public void ResetECD(byte bAddress)
        {
            byte[] btResult;
            enhancedWrite(0x2a, bAddress, (byte)0xdd, 2, out btResult);
            System.Threading.Thread.Sleep(1000);
            enhancedWrite(0x2a, bAddress, (byte)0xdd, 3, out btResult);
        }
        /// <summary>
        /// Reverses the usual register roles: DTR1 carries command 0xb7 and DTR2 carries (bAddress
        /// &lt;&lt; 1) + 1, so address 10 gives 21; DTR is untouched and the frame goes with
        /// address byte 0.
        /// </summary>
        public void ProgramShortAddressEnhanced(byte bAddress)
        {
            byte DTR = 0xb7;
            byte[] btMsg = new byte[3];
            byte hlFlag, byte1;


            WriteDtrAll(-2, DTR, (bAddress << 1) + 1);

            hlFlag = 0;
            byte1 = 0;
            m_DaliSkt.DaliSend(hlFlag, byte1, false, 0xdd, out btMsg);
        }
        /// <summary>
        /// Command 0x80 with DTR 0xff; ChangeShortAddressEnhanced sends the same command with an
        /// encoded address in DTR.
        /// </summary>
        public void ClearShortAddressEnhanced(byte bAddress)
        {
            byte DTR2 = 0x80;
            enhancedSet(DTR2, bAddress, 0xdd, 0xff, true);
        }
        /// <summary>
        /// Encodes the new address as (newAddress &lt;&lt; 1) + 1 in a byte, so 20 becomes 41;
        /// enhancedSet encodes bAddress the same way for DTR1.
        /// </summary>
        public void ChangeShortAddressEnhanced(byte bAddress, byte newAddress)
        {
            byte DTR2 = 0x80;
            newAddress <<= 1;
            newAddress++;
            enhancedSet(DTR2, bAddress, 0xdd, newAddress, true);
        }
        /// <summary>
        /// Command 0xb9 sent directly; QueryShortAddressExtended uses 0xbb.
        /// </summary>
        public byte VerifyEnhancedShortAddress(byte bAddress, bool bExtended, out byte[] btResult)
        {
            int returnVal;
            byte DTR2 = 0xb9;

            btResult = enhancedQuery(DTR2, bAddress, (byte)0xdd, -2, bExtended);
            returnVal = btResult[1];


            return (byte)returnVal;
        }

        public byte[] QueryShortAddressExtended(byte bAddress, bool bExtended)
        {
            byte DTR2 = 0xbb;
            byte[] btResult;

            btResult = enhancedQuery(DTR2, bAddress, (byte)0xdd, -2, bExtended);
            return btResult;
        }

        

        /// <summary>
        /// The first call passes -2, so enhancedSet computes (-2 &lt;&lt; 1) | 1 = -3 and
        /// WriteDtrAll skips DTR1 while sending 0x8f with DTR 255. Then 0x9f goes to broadcast with
        /// DTR 1, and Inhibit sends its two 0xa0 broadcasts.
        /// </summary>
        public void InitFindNew()
        {
            byte DTR2 = 0x8f;
            enhancedSet(DTR2, -2, 0xdd, 255, true);

            DTR2 = 0x9f;
            enhancedSet(DTR2, 255, 0xdd, 1, true);

            Inhibit();
        }
        #endregion

        #region Sensor profile functions
        /// <summary>
        /// Parameter 199 on family 0xdd; ProfileSet writes the same slot, while the lux methods use
        /// 199 on family 222.
        /// </summary>
        public byte ProfileGet(byte bAddress)
        {
            int returnVal;
            byte DTR2 = 199;
            byte[] btResult;
            byte DeviceFamily = 0xdd;
            btResult = enhancedQuery(254, bAddress, DeviceFamily, DTR2, true);
            returnVal = btResult[1];

            return (byte)returnVal;
        }

        public void ProfileSet(byte bAddress, byte bProfile)
        {
            byte DTR2 = 199;
            enhancedSet(DTR2, bAddress, 0xdd, bProfile, true);
        }

        /// <summary>
        /// The value named DTR is passed as the command, so 233 goes to DTR2 and DTR is left as it
        /// was; SensorTurnON does the same with 234.
        /// </summary>
        public void SensorTurnOff(byte bAddress)
        {
            byte DTR = 233;
            enhancedSet(DTR, bAddress, 0xdd, -2, true);
        }

        public void SensorTurnON(byte bAddress)
        {
            byte DTR = 234;
            enhancedSet(DTR, bAddress, 0xdd, -2, true);
        }



        /// <summary>
        /// SeqID 0 sends 5 and any other SeqID sends 21. First 0 goes to parameter 198, the slot
        /// SwitchSelectSet writes, then after 100 ms command 0x2a goes out with that value in DTR.
        /// </summary>
        public void SwitchRunSequence(byte bAddress, byte SeqID)
        {
            byte DTR2;
            if (SeqID == 0)
            {
                DTR2 = 5;
            }
            else
            {
                DTR2 = 21;
            }

            enhancedSet(198, bAddress, 0xdd, 0, true);
            System.Threading.Thread.Sleep(100);
            enhancedSet(0x2a, bAddress, 0xdd, DTR2, true);
        }

        #endregion

        #region Select utility functions

        /// <summary>
        /// Values above 128 lose bit 7 and are halved, so 0x87 (135) gives 3; 128 and below,
        /// including 0, return 255.
        /// </summary>
        public byte DecodeSelect(byte Selected)
        {
            byte Result = 255;

            if (Selected > 128)
            {
                Result = Selected;
                Result &= 127;
                Result /= 2;
            }

            return Result;
        }

        /// <summary>
        /// 255 gives "B" and 0 an empty string. Above 128, (t &amp; 127) / 2 + 1 follows "G:";
        /// otherwise (t &amp; 127) / 2 follows "P:", always two digits. Examples: 0x87 gives
        /// "G:04", 11 gives "P:05", and 128 takes the P branch as "P:00".
        /// </summary>
        public string DecodeTarget(byte bytTarget)
        {

            string Result;
            byte Result1;

            if (bytTarget == 255)
                Result = "B";
            else if (bytTarget == 0)
                Result = string.Empty;
            else
            {
                if (bytTarget > 128)
                    Result = "G:";
                else
                    Result = "P:";

                Result1 = bytTarget;
                Result1 &= 127;
                Result1 /= 2;
                if (Result == "G:")
                    Result1++;
                Result += Result1.ToString("00");
            }

            return Result;
        }

        /// <summary>
        /// Six independent writes to 0xf4 to 0xf7, 0x9a and 0x96; SwitchTimingRead reads the same
        /// parameters in the same order.
        /// </summary>
        public void SwitchTimingWrite(byte bAddress,
            byte Deboune,
            byte ShortPress,
            byte LongPressStart,
            byte LongPressRepeat,
            byte ReleaseDebounce,
            byte MaxShortTime
            )
        {
            enhancedSet(0xf4, bAddress, 0xdd, Deboune, true);
            enhancedSet(0xf5, bAddress, 0xdd, ShortPress, true);
            enhancedSet(0xf6, bAddress, 0xdd, LongPressStart, true);
            enhancedSet(0xf7, bAddress, 0xdd, LongPressRepeat, true);
            enhancedSet(0x9a, bAddress, 0xdd, ReleaseDebounce, true);
            enhancedSet(0x96, bAddress, 0xdd, MaxShortTime, true);

        }


        /// <summary>
        /// Each ref argument is replaced only when its reply header has low bits 1, so a failed
        /// read leaves the caller's value in place.
        /// </summary>
        public void SwitchTimingRead(byte bAddress,
            ref byte Deboune,
            ref byte ShortPress,
            ref byte LongPressStart,
            ref byte LongPressRepeat,
            ref byte ReleaseDebounce,
            ref byte MaxShortTime
             )
        {
            byte[] btResult;

            btResult = enhancedQuery(254, bAddress, 0xdd, 0xf4, true);
            if ((btResult[0] & 3) == 1) Deboune = btResult[1];

            btResult = enhancedQuery(254, bAddress, 0xdd, 0xf5, true);
            if ((btResult[0] & 3) == 1) ShortPress = btResult[1];

            btResult = enhancedQuery(254, bAddress, 0xdd, 0xf6, true);
            if ((btResult[0] & 3) == 1) LongPressStart = btResult[1];

            btResult = enhancedQuery(254, bAddress, 0xdd, 0xf7, true);
            if ((btResult[0] & 3) == 1) LongPressRepeat = btResult[1];

            btResult = enhancedQuery(254, bAddress, 0xdd, 0x9a, true);
            if ((btResult[0] & 3) == 1) ReleaseDebounce = btResult[1];

            btResult = enhancedQuery(254, bAddress, 0xdd, 0x96, true);
            if ((btResult[0] & 3) == 1) MaxShortTime = btResult[1];

        }

        /// <summary>
        /// Each sequence takes five consecutive parameters from 166 + 5 * SeqID: SeqID 0 uses 166
        /// to 170 and SeqID 2 uses 176 to 180.
        /// </summary>
        public void UserSequenceWrite(byte bAddress,
            byte SeqID,
            byte Cmd1,
            byte Delay1,
            byte Cmd2,
            byte Delay2,
            byte Cmd3)
        {
            byte Id = (byte)(SeqID * 5);
            enhancedSet(166 + Id, bAddress, 0xdd, Cmd1, true);
            enhancedSet(167 + Id, bAddress, 0xdd, Delay1, true);
            enhancedSet(168 + Id, bAddress, 0xdd, Cmd2, true);
            enhancedSet(169 + Id, bAddress, 0xdd, Delay2, true);
            enhancedSet(170 + Id, bAddress, 0xdd, Cmd3, true);
        }
        /// <summary>
        /// Reads the five parameters UserSequenceWrite uses; a failed read gives 0.
        /// </summary>
        public void UserSequenceRead(byte bAddress,
            byte SeqID,
            out byte Cmd1,
            out byte Delay1,
            out byte Cmd2,
            out byte Delay2,
            out byte Cmd3)
        {
            byte[] btResult;
            byte Id = (byte)(SeqID * 5);

            btResult = enhancedQuery(254, bAddress, 0xdd, (166 + Id), true);
            Cmd1 = btResult[1];

            btResult = enhancedQuery(254, bAddress, 0xdd, (167 + Id), true);
            Delay1 = btResult[1];

            btResult = enhancedQuery(254, bAddress, 0xdd, (168 + Id), true);
            Cmd2 = btResult[1];

            btResult = enhancedQuery(254, bAddress, 0xdd, (169 + Id), true);
            Delay2 = btResult[1];

            btResult = enhancedQuery(254, bAddress, 0xdd, (170 + Id), true);
            Cmd3 = btResult[1];
        }

        /// <summary>
        /// Writes Profile + 8 to parameter 0x22, then for each value writes its index 0 to 4 to
        /// 0x23 followed by the value to 0x24; every value goes to 0x24, so the index write just
        /// before it is what separates the five.
        /// </summary>
        public void ProfileSequenceWrite(byte bAddress,
            byte Profile,
            byte Cmd1,
            byte Delay1,
            byte Cmd2,
            byte Delay2,
            byte Cmd3)
        {
            enhancedSet(0x22, bAddress, 0xdd, (Profile + 8), true);

            enhancedSet(0x23, bAddress, 0xdd, 0, true);
            enhancedSet(0x24, bAddress, 0xdd, Cmd1, true);

            enhancedSet(0x23, bAddress, 0xdd, 1, true);
            enhancedSet(0x24, bAddress, 0xdd, Delay1, true);

            enhancedSet(0x23, bAddress, 0xdd, 2, true);
            enhancedSet(0x24, bAddress, 0xdd, Cmd2, true);

            enhancedSet(0x23, bAddress, 0xdd, 3, true);
            enhancedSet(0x24, bAddress, 0xdd, Delay2, true);

            enhancedSet(0x23, bAddress, 0xdd, 4, true);
            enhancedSet(0x24, bAddress, 0xdd, Cmd3, true);
        }
        /// <summary>
        /// Same selection steps, reading 0x24 after each index write.
        /// </summary>
        public void ProfileSequenceRead(byte bAddress,
            byte Profile,
            byte SeqID,
            out byte Cmd1,
            out byte Delay1,
            out byte Cmd2,
            out byte Delay2,
            out byte Cmd3)
        {
            byte[] btResult;

            enhancedSet(0x22, bAddress, 0xdd, (Profile + 8), true);

            enhancedSet(0x23, bAddress, 0xdd, 0, true);
            btResult = enhancedQuery(254, bAddress, 0xdd, 0x24, true);
            Cmd1 = btResult[1];

            enhancedSet(0x23, bAddress, 0xdd, 1, true);
            btResult = enhancedQuery(254, bAddress, 0xdd, 0x24, true);
            Delay1 = btResult[1];

            enhancedSet(0x23, bAddress, 0xdd, 2, true);
            btResult = enhancedQuery(254, bAddress, 0xdd, 0x24, true);
            Cmd2 = btResult[1];

            enhancedSet(0x23, bAddress, 0xdd, 3, true);
            btResult = enhancedQuery(254, bAddress, 0xdd, 0x24, true);
            Delay2 = btResult[1];

            enhancedSet(0x23, bAddress, 0xdd, 4, true);
            btResult = enhancedQuery(254, bAddress, 0xdd, 0x24, true);
            Cmd3 = btResult[1];

        }

        /// <summary>
        /// Sends 253 as the command itself instead of using the 254 read pattern.
        /// </summary>
        public byte AdvancedFunctionRead(byte bAddress)
        {
            byte DTR2 = 253;
            byte[] btResult = enhancedQuery(DTR2, bAddress, 0xdd, -2, true);
            byte value = btResult[1];
            return value;
        }


        /// <summary>
        /// Target 1 to 4 map to 0xf4 to 0xf7 on family 0xde.
        /// </summary>
        public void SensorPEALLCWrite(byte bAddress, byte Target, byte byRatio)
        {
            byte DTR2 = (byte)(0xf4 + (byte)(Target - 1));
            enhancedSet(DTR2, bAddress, 0xde, byRatio, true);
        }
        public void SensorPEALLCRead(byte bAddress, byte Target, out byte byRatio)
        {
            byte DTR2 = (byte)(0xf4 + (byte)(Target - 1));
            byte[] btResult = enhancedQuery(254, bAddress, 0xde, DTR2, true);
            byRatio = btResult[1];

        }

        /// <summary>
        /// Parameter 0xc2 on family 0xde.
        /// </summary>
        public void SensorStatusRead(byte bAddress, out byte byStatus)
        {
            byte DTR2 = 0xc2;
            byte[] btResult = enhancedQuery(254, bAddress, 0xde, DTR2, true);
            byStatus = btResult[1];

        }

        /// <summary>
        /// Parameter 0xb6 on family 0xde.
        /// </summary>
        public void SensorMotionTurnOnWrite(byte bAddress, byte btEnable)
        {
            byte DTR2 = 0xb6;
            enhancedSet(DTR2, bAddress, 0xde, btEnable, true);
        }
        public void SensorMotionTurnOnRead(byte bAddress, out byte btEnable)
        {
            byte DTR2 = 0xb6;
            byte[] btResult = enhancedQuery(254, bAddress, 0xde, DTR2, true);
            btEnable = btResult[1];
        }


        /// <summary>
        /// Parameter 0xb0 on family 0xde.
        /// </summary>
        public void SensorTriggeredByOthersWrite(byte bAddress, byte btEnable)
        {
            byte DTR2 = 0xb0;
            enhancedSet(DTR2, bAddress, 0xde, btEnable, true);
        }
        public void SensorTriggeredByOthersRead(byte bAddress, out byte btEnable)
        {
            byte DTR2 = 0xb0;
            byte[] btResult = enhancedQuery(254, bAddress, 0xde, DTR2, true);
            btEnable = btResult[1];
        }


        /// <summary>
        /// Uses the 0x22, 0x23, 0x24 selection steps of ProfileSequenceWrite with 0 in 0x22 and
        /// index 7.
        /// </summary>
        public void EnableAskPermmisionOff(byte bAddress, byte btFlag)
        {
            enhancedSet(0x22, bAddress, 0xdd, 0, true);
            enhancedSet(0x23, bAddress, 0xdd, 7, true);
            enhancedSet(0x24, bAddress, 0xdd, btFlag, true);

        }
        /// <summary>
        /// Same steps with index 0.
        /// </summary>
        public void EnableAskPermmisionOn(byte bAddress, byte btFlag)
        {
            enhancedSet(0x22, bAddress, 0xdd, 0, true);
            enhancedSet(0x23, bAddress, 0xdd, 0, true);
            enhancedSet(0x24, bAddress, 0xdd, btFlag, true);

        }





        /// <summary>
        /// Parameter 0xb2 on family 0xde.
        /// </summary>
        public void SensorLastOnWrite(byte bAddress, byte btEnable)
        {
            byte DTR2 = 0xb2;
            enhancedSet(DTR2, bAddress, 0xde, btEnable, true);
        }
        public void SensorLastOnRead(byte bAddress, out byte btEnable)
        {
            byte DTR2 = 0xb2;
            byte[] btResult = enhancedQuery(254, bAddress, 0xde, DTR2, true);
            btEnable = btResult[1];
        }


        /// <summary>
        /// Parameter 0xb4 on family 0xde.
        /// </summary>
        public void SensorOffOnSceneWrite(byte bAddress, byte btEnable)
        {
            byte DTR2 = 0xb4;
            enhancedSet(DTR2, bAddress, 0xde, btEnable, true);
        }
        public void SensorOffOnSceneRead(byte bAddress, out byte btEnable)
        {
            byte DTR2 = 0xb4;
            byte[] btResult = enhancedQuery(254, bAddress, 0xde, DTR2, true);
            btEnable = btResult[1];
        }

        /// <summary>
        /// Command 0x97 sent directly; QueryEnhancedVersionNumberII uses 0xff.
        /// </summary>
        public byte QueryEnhancedVersionNumber(byte bAddress, bool bExtended, out byte[] btResult)
        {
            int returnVal;
            byte DTR2 = 0x97;

            btResult = enhancedQuery(DTR2, bAddress, 0xdd, -2, bExtended);
            returnVal = btResult[1];
            return (byte)returnVal;
        }
        public byte QueryEnhancedVersionNumberII(byte bAddress, bool bExtended, out byte[] btResult)
        {
            int returnVal;
            byte DTR2 = 0xff;

            btResult = enhancedQuery(DTR2, bAddress, 0xdd, -2, bExtended);
            returnVal = btResult[1];
            return (byte)returnVal;
        }




        /// <summary>
        /// Selects bank 0, location 9 with commands 0x9d and 0x9e, each frame sent twice, then
        /// issues 0xc5 twice and takes the first reply as btHigh and the second as btLow.
        /// </summary>
        public void GetVersion(byte bAddress, out byte btLow, out byte btHigh)
        {


            enhancedSet(0x9d, bAddress, 0xdd, 0, true, true);
            enhancedSet(0x9e, bAddress, 0xdd, 9, true, true);
            byte[] btResult;
            btResult = enhancedQuery(0xc5, bAddress, 0xdd, -2, true);
            btHigh = btResult[1];
            btResult = enhancedQuery(0xc5, bAddress, 0xdd, -2, true);
            btLow = btResult[1];

        }

        /// <summary>
        /// Command 0x21 with DTR 200, sent twice; a failed exchange gives -2, returned as 254.
        /// </summary>
        public byte GetVersionExtended(byte bAddress)
        {

            byte btVersion = (byte) enhancedSet(0x21, bAddress, 0xdd, 200, true, true);
            return btVersion;
        }

        /// <summary>
        /// Selects bank 0, location 11, then reads 0xc5 four times, filling srNO from index 3 down
        /// to 0. BitConverter.ToUInt32 uses the machine's byte order; on little-endian hardware
        /// replies 0x12, 0x34, 0x56, 0x78 give 0x12345678.
        /// </summary>
        public uint GetEnhancedSerialNumber(byte bAddress)
        {
            byte[] srNO = new byte[4];

            enhancedSet(0x9d, bAddress, 0xdd, 0, true, true);
            enhancedSet(0x9e, bAddress, 0xdd, 11, true, true);
            byte[] btResult;
            uint temp;
            for (int i = 3; i >= 0; i--)
            {
                btResult = enhancedQuery(0xc5, bAddress, 0xdd, -2, true);
                srNO[i] = btResult[1];
            }

            temp = BitConverter.ToUInt32(srNO, 0);
            return temp;
        }


        /// <summary>
        /// Command 0x29 with DTR 82.
        /// </summary>
        public void FactoryReset(byte bAddress)
        {
            byte DTR2 = (byte)0x29;
            enhancedSet(DTR2, bAddress, 0xdd, 82, true);
        }



        /// <summary>
        /// Parameter 0x54 on family 0xdd; SwitchPowerOnModeRead reads it back.
        /// </summary>
        public void SwitchPowerOnModeWrite(byte bAddress, byte btMode)
        {
            byte DTR2 = (byte)0x54;
            enhancedSet(DTR2, bAddress, 0xdd, btMode, true);
        }

        public byte SwitchPowerOnModeRead(byte bAddress)
        {
            byte DTR2 = (byte)0x54;
            byte[] btResult = enhancedQuery(254, bAddress, 0xdd, DTR2, true);
            byte value = btResult[1];
            return value;
        }



        /// <summary>
        /// Sends 0x98 through the byte[] overload of enhancedWrite and decodes the header: a zero
        /// byte gives SocketError, otherwise low bits 0 DaliOk, 1 DaliData, 2 DaliNo, 3 DaliError.
        /// Example: 0x04 gives DaliOk and 0x05 DaliData. Data is set whatever the result.
        /// </summary>
        public DaliReturn QueryEnhancedDTR(byte bAddress,  out byte Data)
        {
            byte Header;
            byte DTR2 = 0x98;

            byte[] btResult = enhancedWrite(DTR2, bAddress, 0xdd, -2, true);

            Data = btResult[1];
            Header = (byte)(btResult[0] & 3);
            DaliReturn Result;
            if (btResult[0] == 0)
                Result = DaliReturn.SocketError;
            else if (Header == 0)
                Result = DaliReturn.DaliOk;
            else if (Header == 1)
                Result = DaliReturn.DaliData;
            else if (Header == 2)
                Result = DaliReturn.DaliNo;
            else
                Result = DaliReturn.DaliError;
            return Result;
        }

        /// <summary>
        /// Same decoding as QueryEnhancedDTR, for command 0xfd.
        /// </summary>
        public DaliReturn QueryAdvancedValue(byte bAddress, out byte Data)
        {
            byte Header;
            byte DTR2 = 0xfd;

            byte[] btResult = enhancedWrite(DTR2, bAddress, 0xdd, -2, true);

            Data = btResult[1];
            Header = (byte)(btResult[0] & 3);
            DaliReturn Result;
            if (btResult[0] == 0)
                Result = DaliReturn.SocketError;
            else if (Header == 0)
                Result = DaliReturn.DaliOk;
            else if (Header == 1)
                Result = DaliReturn.DaliData;
            else if (Header == 2)
                Result = DaliReturn.DaliNo;
            else
                Result = DaliReturn.DaliError;
            return Result;
        }

        /// <summary>
        /// Read pattern for parameter 0xfc, with 0xfe (254) written as the command.
        /// </summary>
        public byte QueryStatus(byte bAddress)
        {
            byte[] btResult = enhancedQuery(0xfe, bAddress, 0xdd, 0xfc, true);
            byte Result = btResult[1];
            return Result;
        }


        /// <summary>
        /// Broadcasts 0xa3 on family 0xde with 0xa3 also in DTR; the reply is ignored.
        /// </summary>
        public void BroadcastSensorUpgrade()
        {
            byte DTR2 = 0xa3;
            enhancedSet(DTR2, 0xff, 0xde, 0xa3, true);
        }



        #endregion
    }
}
