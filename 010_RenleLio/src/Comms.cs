/*
 * Wraps a DaliSocket with typed reads and writes of numbered device settings, each built from up
 * to three staged data values followed by one trigger frame. Most public methods pick a register
 * number, often offset by a profile or switch index. They hand it to enhancedSet to store a byte
 * or to enhancedQuery to fetch one, and reads take the answer from index 1 of the reply array.
 * Both helpers stage values through WriteDtrAll, which sends DTR, DTR1 and DTR2 in that order and
 * skips any value below zero, before DaliSend transmits the trigger. The single socket field is
 * shared by every call, so Connect with an address must create it before any method that touches
 * the socket, and multi-step methods rely on their frames going out in the order written.
 */
using System;

namespace RenleLio
{
    /// <summary>
    /// Keeps no state besides the socket; every setting lives on the device and is fetched again on
    /// each read.
    /// </summary>
    public class Comms
    {
        /// <summary>
        /// Created by Connect(string) on first use and reused after that; being public, outside
        /// code can also set or share it.
        /// </summary>
        public DrameDex.DaliSocket m_DaliSkt;

        #region Properties
        /// <summary>
        /// Reads and writes the socket's flag directly with no null check, so it needs the socket
        /// to exist; IsConnected reads it inside its try block.
        /// </summary>
        public bool SerialPort
        {
            get
            {
                return m_DaliSkt.SerialPort;
            }
            set
            {
                m_DaliSkt.SerialPort = value;
            }
        }

        /// <summary>
        /// Reports 0xFF while no socket exists, and a value set at that time is dropped rather than
        /// stored, so a line chosen before connecting is not remembered.
        /// </summary>
        public byte DALILine
        {
            get
            {
                byte byLine = (byte)0xFF;
                if (m_DaliSkt != null)
                {
                    byLine = m_DaliSkt.Loop;
                }
                return byLine;
            }

            set
            {
                if (m_DaliSkt != null)
                {
                    m_DaliSkt.Loop = value;
                }
            }
        }
        #endregion

        /// <summary>
        /// Creates the socket only if none exists and overwrites its IPAddress on every call before
        /// opening, so a second call with another address retargets the same socket object; the
        /// result is whatever Open reports.
        /// </summary>
        public bool Connect(string IPAddress)
        {
            if (m_DaliSkt == null)
            {
                m_DaliSkt = new DrameDex.DaliSocket();
            }
            m_DaliSkt.IPAddress = IPAddress;

            return m_DaliSkt.Open();
        }

        /// <summary>
        /// Reopens with the address stored by an earlier Connect(string), which must have run first
        /// to create the socket.
        /// </summary>
        public bool Connect()
        {
            return m_DaliSkt.Open();
        }

        /// <summary>
        /// Falls back to the SerialPort flag when IsOpen is false; any exception, including one
        /// from a socket that was never created, leaves the result false.
        /// </summary>
        public bool IsConnected()
        {
            bool bConnected = false;
            try
            {
                bConnected = m_DaliSkt.IsOpen();
                if (!bConnected)
                    bConnected = SerialPort;
            }
            catch (Exception)
            {

            }
            return bConnected;
        }

        /// <summary>
        /// Closes without discarding the socket, so Connect() can reopen it later with the stored
        /// address.
        /// </summary>
        public void Disconnect()
        {
            m_DaliSkt.Close();
        }

        /// <summary>
        /// Stages a data value as a type 3 frame with command byte 163 and the value as second
        /// byte; the reply buffer is discarded. WriteDtrAll sends this stage first.
        /// </summary>
        public void WriteDTR(byte btData)
        {
            byte[] reply = new byte[3];
            m_DaliSkt.DaliSend(3, 163, false, btData, ref reply);
            return;
        }

        /// <summary>
        /// Same frame shape as WriteDTR with command byte 195; WriteDtrAll sends it second.
        /// </summary>
        public void WriteDTR1(byte btData)
        {
            byte[] reply = new byte[3];
            m_DaliSkt.DaliSend(3, 195, false, btData, ref reply);
            return;
        }

        /// <summary>
        /// Same frame shape with command byte 197; WriteDtrAll sends it last, just before the
        /// helpers send their trigger frame.
        /// </summary>
        public void WriteDTR2(byte btData)
        {
            byte[] reply = new byte[3];
            m_DaliSkt.DaliSend(3, 197, false, btData, ref reply);
            return;
        }

        /// <summary>
        /// Sends type 2 with the address as first byte and 152 as second, and returns reply[1];
        /// reply[0] and reply[2] are not checked, so the result rests on what DaliSend puts in
        /// index 1 of a buffer that starts at zero.
        /// </summary>
        public byte ReadDTR(byte Addr)
        {
            byte btData;
            byte[] reply = new byte[3];
            m_DaliSkt.DaliSend(2, Addr, false, 152, ref reply);
            btData = reply[1];
            return btData;
        }

        /// <summary>
        /// Same as ReadDTR with second byte 156.
        /// </summary>
        public byte ReadDTR1(byte Addr)
        {
            byte btData;
            byte[] reply = new byte[3];
            m_DaliSkt.DaliSend(2, Addr, false, 156, ref reply);
            btData = reply[1];
            return btData;
        }

        /// <summary>
        /// Same as ReadDTR with second byte 157.
        /// </summary>
        public byte ReadDTR2(byte Addr)
        {
            byte btData;
            byte[] reply = new byte[3];
            m_DaliSkt.DaliSend(2, Addr, false, 157, ref reply);
            btData = reply[1];
            return btData;
        }


        /// <summary>
        /// Sends 162 through enhancedSet with DTR skipped (-2), so only DTR1, the encoded address,
        /// and DTR2 are staged before the trigger; bAddress 3 stages DTR1 as 7.
        /// </summary>
        public void Identify(byte bAddr)
        {
            byte cmd = 221;
            enhancedSet(162, bAddr, cmd, -2, true);

        }

        /// <summary>
        /// Address 255 encodes to (255 &lt;&lt; 1) | 1 = 511, which the byte cast in WriteDtrAll
        /// sends as 255; DTR stays unwritten.
        /// </summary>
        public void SelectionClear()
        {
            enhancedSet(164, 255, 221, -2, true);
        }

        /// <summary>
        /// Returns reply[1] of the trigger frame as a byte; the -2 that enhancedSet returns for a
        /// null reply becomes 254 after the cast.
        /// </summary>
        public byte SelectionFind()
        {
            byte bResult = (byte)enhancedSet(163, 255, 221, -2, true);
            return bResult;
        }

        /// <summary>
        /// Stages up to three values in the fixed order DTR, DTR1, DTR2, sending only those above
        /// -1; callers pass -2 to leave a slot unwritten. Each value is cast to byte, so an int
        /// above 255 keeps only its low eight bits, e.g. 401 goes out as 145.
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

        /// <summary>
        /// Stages the data values, sends one trigger frame whose second byte is deviceFamily, and
        /// returns the whole reply array for the caller to index. In enhanced mode DTR1 carries
        /// (address &lt;&lt; 1) | 1, so 5 becomes 11, and the frame has type 0 and first byte 0. In
        /// plain mode DTR1 carries the raw address, the address is also the first byte, and the
        /// type is 0 above 63 and 2 otherwise: 255 gives type 0, 40 gives type 2.
        /// </summary>
        private byte[] enhancedQuery(int dtr2_command_number, int dtr1_deviceAddress, int deviceFamily, int dtr, bool enhanced, bool bDup = false)
        {
            byte[] hr_fbr = new byte[3];
            byte bCmdType;
            byte bCmd = 0;
            byte bCmd2 = 0;

            bCmd2 = (byte)deviceFamily;

            if (enhanced)
            {
                // Register reads pass 254 as dtr2_command_number and the register number as dtr,
                // the reverse of writes through enhancedSet, where the register rides in DTR2 and
                // the value in DTR.
                WriteDtrAll(dtr, (dtr1_deviceAddress << 1) | 1, dtr2_command_number);
                bCmdType = 0;
            }
            else
            {
                WriteDtrAll(dtr, dtr1_deviceAddress, dtr2_command_number);
                if (dtr1_deviceAddress > 63)
                    bCmdType = 0x00;
                else
                    bCmdType = 0x02;
                bCmd = (byte)dtr1_deviceAddress;
            }
            // Sent straight after the staging writes, with deviceFamily as the second byte.
            m_DaliSkt.DaliSend(bCmdType, bCmd, false, bCmd2, ref hr_fbr);
            // With bDup the same frame goes out twice and the second reply overwrites the first in
            // hr_fbr.
            if (bDup)
                m_DaliSkt.DaliSend(bCmdType, bCmd, false, bCmd2, ref hr_fbr);

            int iResult = hr_fbr[1];
            return hr_fbr;
        }

        /// <summary>
        /// Uses the same staging and trigger sequence as enhancedQuery but returns only reply[1] as
        /// an int, or -2 when the array comes back null. Callers put the register in
        /// dtr2_command_number and the value in dtr: SwitchFunctionWrite with profile 1 and value 9
        /// stages DTR 9, DTR1 (address &lt;&lt; 1) | 1 and DTR2 201.
        /// </summary>
        private int enhancedSet(int dtr2_command_number, int dtr1_deviceAddress, int deviceFamily, int dtr, bool enhanced, bool bDup = false)
        {
            byte[] hr_fbr = new byte[3];
            byte bCmdType = 0;
            byte bCmd = 0;
            int iResult = -2;
            byte bCmd2 = 0;
            if (enhanced)
            {
                WriteDtrAll(dtr, (dtr1_deviceAddress << 1) | 1, dtr2_command_number);
                bCmd2 = (byte)deviceFamily;
                bCmdType = 0;
            }
            else
            {
                // The plain path skips DTR1 and always uses type 2 with the raw address as first
                // byte, unlike enhancedQuery's plain path, which writes DTR1 and switches to type
                // 0 above address 63.
                WriteDtrAll(dtr, -2, dtr2_command_number);
                bCmdType = 0x02;
                bCmd2 = (byte)deviceFamily;
                bCmd = (byte)dtr1_deviceAddress;
            }
            m_DaliSkt.DaliSend(bCmdType, bCmd, false, bCmd2, ref hr_fbr);
            if (bDup)
                m_DaliSkt.DaliSend(bCmdType, bCmd, false, bCmd2, ref hr_fbr);

            // The -2 default survives only when DaliSend leaves the array null.
            if (hr_fbr != null)
                iResult = hr_fbr[1];

            return iResult;
        }

        /// <summary>
        /// Register 200 + bProfile, e.g. profile 3 reads register 203; the byte cast wraps from
        /// profile 56, which lands on register 0.
        /// </summary>
        public byte SwitchFunctionRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(200 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SwitchFunctionRead reads, with byteValue staged in DTR.
        /// </summary>
        public void SwitchFunctionWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(200 + bProfile);
            enhancedSet(bFunction, bAddress, 221, byteValue, bExtended);
        }

        /// <summary>
        /// Packs the presence flags into bits 0 to 3 and the inverted flags into bits 4 to 7, where
        /// an upper bit is set when its input is not inverted. Presence on inputs 1 and 3 with
        /// nothing inverted gives 0xF0 | 0x05 = 0xF5; all inverted with no presence gives 0. The
        /// byte is stored in register 44 under second byte 221.
        /// </summary>
        public void WriteSwitchSensorMode(byte bAddress, bool bExtended, bool isPresence1, bool isPresence2, bool isPresence3, bool isPresence4,
            bool isInverted1, bool isInverted2, bool isInverted3, bool isInverted4)
        {
            byte data = 0;
            data = (byte)(data | (isInverted4 ? 0x0 : 0x80));
            data = (byte)(data | (isInverted3 ? 0x0 : 0x40));
            data = (byte)(data | (isInverted2 ? 0x0 : 0x20));
            data = (byte)(data | (isInverted1 ? 0x0 : 0x10));

            data = (byte)(data | (isPresence4 ? 0x08 : 0));
            data = (byte)(data | (isPresence3 ? 0x04 : 0));
            data = (byte)(data | (isPresence2 ? 0x02 : 0));
            data = (byte)(data | (isPresence1 ? 0x01 : 0));

            byte bFunction = 44;
            enhancedSet(bFunction, bAddress, 221, data, bExtended);
        }

        /// <summary>
        /// Reads register 44 and unpacks the layout WriteSwitchSensorMode writes, a clear bit among
        /// 4 to 7 meaning inverted; reading 0xF5 reports presence on inputs 1 and 3 and no input
        /// inverted.
        /// </summary>
        public void ReadSwitchSensorMode(byte bAddress, bool bExtended, out bool isPresence1, out bool isPresence2, out bool isPresence3, out bool isPresence4,
            out bool isInverted1, out bool isInverted2, out bool isInverted3, out bool isInverted4)
        {
            int iResult;
            byte bFunction = 44;
            byte[] btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            iResult = btResult[1];

            isPresence1 = ((iResult & 0x01) == 0x01);
            isPresence2 = (((iResult >> 1) & 0x01) == 0x01);
            isPresence3 = (((iResult >> 2) & 0x01) == 0x01);
            isPresence4 = (((iResult >> 3) & 0x01) == 0x01);

            isInverted1 = (((iResult >> 4) & 0x01) == 0x0);
            isInverted2 = (((iResult >> 5) & 0x01) == 0x0);
            isInverted3 = (((iResult >> 6) & 0x01) == 0x0);
            isInverted4 = (((iResult >> 7) & 0x01) == 0x0);
        }

        /// <summary>
        /// Writes 0 to register 0xB1 under second byte 222, the value the Sensor methods use where
        /// the Switch methods use 221.
        /// </summary>
        public void EnableSensorControl(byte bAddress, bool bExtended)
        {
            byte bFunction = 0xB1;
            byte data = 0x00;
            enhancedSet(bFunction, bAddress, 222, data, bExtended);
        }

        /// <summary>
        /// Register 232 + bProfile, so profile 2 reads 234; from profile 24 the byte cast wraps
        /// past 255 to 0.
        /// </summary>
        public byte SensorModeRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(232 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SensorModeRead reads, with the same arithmetic.
        /// </summary>
        public void SensorModeWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(232 + bProfile);
            enhancedSet(bFunction, bAddress, 222, byteValue, bExtended);
        }

        /// <summary>
        /// Register 212 + bProfile, so profile 1 gives 213.
        /// </summary>
        public byte SensorPowerOnRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(212 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SensorPowerOnRead reads.
        /// </summary>
        public void SensorPowerOnWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(212 + bProfile);
            enhancedSet(bFunction, bAddress, 222, byteValue, bExtended);
        }

        /// <summary>
        /// Register 236 + bProfile; profile 3 gives 239 and profile 20 wraps to 0.
        /// </summary>
        public byte SensorReceivedOffRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(236 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SensorReceivedOffRead reads.
        /// </summary>
        public void SensorReceivedOffWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(236 + bProfile);
            enhancedSet(bFunction, bAddress, 222, byteValue, bExtended);
        }

        /// <summary>
        /// Register 240 + bProfile; profile 3 gives 243.
        /// </summary>
        public byte SensorReceivedOnRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(240 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SensorReceivedOnRead reads.
        /// </summary>
        public void SensorReceivedOnWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(240 + bProfile);
            enhancedSet(bFunction, bAddress, 222, byteValue, bExtended);
        }

        /// <summary>
        /// Register 189 under 222, always in enhanced mode whatever addressing the caller uses
        /// elsewhere.
        /// </summary>
        public byte PELuxFollowingRead(byte bAddress)
        {
            int iResult;
            byte bFunction = (byte)(189);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes register 189 in enhanced mode.
        /// </summary>
        public void PELuxFollowingWrite(byte bAddress, byte byteValue)
        {
            byte bFunction = (byte)(189);
            enhancedSet(bFunction, bAddress, 222, byteValue, true);
        }

        /// <summary>
        /// Register 195 + bProfile, always enhanced; profile 0 reads 195.
        /// </summary>
        public byte SensorPIRSensitivityRead(byte bAddress, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(195 + bProfile);
            bool bEnhanced = true;
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, bEnhanced);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SensorPIRSensitivityRead reads, always enhanced.
        /// </summary>
        public void SensorPIRSensitivityWrite(byte bAddress, byte bProfile, byte byteValue)
        {
            bool bEnhanced = true;
            byte bFunction = (byte)(195 + bProfile);
            enhancedSet(bFunction, bAddress, 222, byteValue, bEnhanced);
        }

        /// <summary>
        /// Register 208 + bProfile; profile 2 gives 210.
        /// </summary>
        public byte SensorOverrideRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(208 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SensorOverrideRead reads.
        /// </summary>
        public void SensorOverrideWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(208 + bProfile);
            enhancedSet(bFunction, bAddress, 222, byteValue, bExtended);
        }

        /// <summary>
        /// Register 220 + bProfile under 222; SwitchLEDBrightnessRead uses the same numbers under
        /// 221, so only the second byte tells the two apart.
        /// </summary>
        public byte SensorIdleOffRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(220 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SensorIdleOffRead reads.
        /// </summary>
        public void SensorIdleOffWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(220 + bProfile);
            enhancedSet(bFunction, bAddress, 222, byteValue, bExtended);
        }

        /// <summary>
        /// Register 224 + bProfile under 222, sharing its numbers with SwitchLEDModeRead under 221.
        /// </summary>
        public byte SensorOnModeRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(224 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SensorOnModeRead reads.
        /// </summary>
        public void SensorOnModeWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(224 + bProfile);
            enhancedSet(bFunction, bAddress, 222, byteValue, bExtended);
        }

        /// <summary>
        /// Register 228 + bProfile under 222; SensorTargetsRead starts at the same number but under
        /// 221.
        /// </summary>
        public byte SensorOnLevelRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(228 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SensorOnLevelRead reads.
        /// </summary>
        public void SensorOnLevelWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(228 + bProfile);
            enhancedSet(bFunction, bAddress, 222, byteValue, bExtended);
        }

        /// <summary>
        /// Register 216 + bProfile; profile 3 gives 219.
        /// </summary>
        public byte SensorIdleOffTimeRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(216 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SensorIdleOffTimeRead reads.
        /// </summary>
        public void SensorIdleOffTimeWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(216 + bProfile);
            enhancedSet(bFunction, bAddress, 222, byteValue, bExtended);
        }


        #region Sensor Angle 
        /// <summary>
        /// Writes btSwitch into register 198 under 221; SwitchRunSequence writes 0 to the same
        /// register before triggering a sequence.
        /// </summary>
        public void SwitchSelectSet(byte bAddress, bool bExtended, byte btSwitch)
        {
            byte bFunction = 198;
            enhancedSet(bFunction, bAddress, 221, btSwitch, bExtended);
        }

        /// <summary>
        /// Writes four targets to registers four apart starting at 228 + Profile, one enhancedSet
        /// call each; Profile 1 uses 229, 233, 237 and 241. The running sum is cast to byte at each
        /// step, so from Profile 16 the later registers wrap past 255, e.g. 244 + 12 becomes 0.
        /// </summary>
        public void SensorTargetsWrite(byte bAddress, byte Profile, bool bExtended, byte bTarget1, byte bTarget2, byte bTarget3, byte bTarget4)
        {
            byte bFunction = 228;
            bFunction = (byte)(bFunction + Profile);
            enhancedSet(bFunction, bAddress, 221, bTarget1, bExtended);
            bFunction = (byte)(bFunction + 4);
            enhancedSet(bFunction, bAddress, 221, bTarget2, bExtended);
            bFunction = (byte)(bFunction + 4);
            enhancedSet(bFunction, bAddress, 221, bTarget3, bExtended);
            bFunction = (byte)(bFunction + 4);
            enhancedSet(bFunction, bAddress, 221, bTarget4, bExtended);
        }

        /// <summary>
        /// Reads the four registers SensorTargetsWrite fills, one enhancedQuery each in the same
        /// order; the incoming values of the ref parameters are ignored and replaced by reply[1].
        /// </summary>
        public void SensorTargetsRead(byte bAddress, byte Profile, bool bExtended, ref int bTarget1, ref int bTarget2, ref int bTarget3, ref int bTarget4)
        {
            byte bFunction = 228;
            bFunction = (byte)(bFunction + Profile);
            byte[] btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            bTarget1 = btResult[1];
            bFunction = (byte)(bFunction + 4);
            btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            bTarget2 = btResult[1];
            bFunction = (byte)(bFunction + 4);
            btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            bTarget3 = btResult[1];
            bFunction = (byte)(bFunction + 4);
            btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            bTarget4 = btResult[1];
        }
        #endregion

        /// <summary>
        /// Register 248 + bProfile; profile 7 gives 255 and profile 8 wraps to 0.
        /// </summary>
        public byte SwitchAdvancedFunctionRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(248 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SwitchAdvancedFunctionRead reads.
        /// </summary>
        public void SwitchAdvancedFunctionWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(248 + bProfile);
            enhancedSet(bFunction, bAddress, 221, byteValue, bExtended);
        }

        /// <summary>
        /// Register 220 + bProfile under 221.
        /// </summary>
        public byte SwitchLEDBrightnessRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(220 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SwitchLEDBrightnessRead reads.
        /// </summary>
        public void SwitchLEDBrightnessWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(220 + bProfile);
            enhancedSet(bFunction, bAddress, 221, byteValue, bExtended);
        }

        /// <summary>
        /// Register 141, always enhanced.
        /// </summary>
        public byte SwitchOverrideSequenceRead(byte bAddress)
        {
            int iResult;
            byte bFunction = (byte)(141);
            bool bExtended = true;
            byte[] btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes register 141, always enhanced.
        /// </summary>
        public void SwitchOverrideSequenceWrite(byte bAddress, byte byteValue)
        {
            byte bFunction = (byte)(141);
            bool bExtended = true;
            enhancedSet(bFunction, bAddress, 221, byteValue, bExtended);
        }

        /// <summary>
        /// Register 181, always enhanced.
        /// </summary>
        public byte SwitchSequenceTriggerRead(byte bAddress)
        {
            int iResult;
            byte bFunction = (byte)(181);
            bool bExtended = true;
            byte[] btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes register 181, always enhanced.
        /// </summary>
        public void SwitchSequenceTriggerWrite(byte bAddress, byte byteValue)
        {
            byte bFunction = (byte)(181);
            bool bExtended = true;
            enhancedSet(bFunction, bAddress, 221, byteValue, bExtended);
        }

        /// <summary>
        /// Register 224 + bProfile under 221.
        /// </summary>
        public byte SwitchLEDModeRead(byte bAddress, bool bExtended, byte bProfile)
        {
            int iResult;
            byte bFunction = (byte)(224 + bProfile);
            byte[] btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SwitchLEDModeRead reads.
        /// </summary>
        public void SwitchLEDModeWrite(byte bAddress, bool bExtended, byte bProfile, byte byteValue)
        {
            byte bFunction = (byte)(224 + bProfile);
            enhancedSet(bFunction, bAddress, 221, byteValue, bExtended);
        }

        /// <summary>
        /// Register 191 under 221, always enhanced; the lux tolerance methods use 191 under 222.
        /// </summary>
        public void SwitchEnableOnandUpWrite(byte bAddress, byte bEnable)
        {
            byte bFunction = (byte)(191);
            enhancedSet(bFunction, bAddress, 221, bEnable, true);
        }
        /// <summary>
        /// Hands the byte back through an out parameter rather than a return value.
        /// </summary>
        public void SwitchEnableOnandUpRead(byte bAddress, out byte btEnable)
        {
            byte bFunction = (byte)(191);
            byte[] btResult = enhancedQuery(254, bAddress, 221, bFunction, true);
            btEnable = btResult[1];
        }

        /// <summary>
        /// Register 140, always enhanced.
        /// </summary>
        public void SwitchEnhancedToggleResetWrite(byte bAddress, byte bEnable)
        {
            byte bFunction = 140;
            enhancedSet(bFunction, bAddress, 221, bEnable, true);
        }
        /// <summary>
        /// Reads register 140 into the out parameter.
        /// </summary>
        public void SwitchEnhancedToggleResetRead(byte bAddress, out byte btEnable)
        {
            byte bFunction = (byte)(140);
            byte[] btResult = enhancedQuery(254, bAddress, 221, bFunction, true);
            btEnable = btResult[1];
        }

        /// <summary>
        /// Register 204 + btProfile + 4 × btSwitch, so the profile moves within a block of four and
        /// the switch steps between blocks: profile 1 with switch 2 gives 213. The sum is computed
        /// as int and then cast, so totals above 255 wrap.
        /// </summary>
        public byte SwitchActionRead(byte bAddress, bool bExtended, byte btProfile, byte btSwitch)
        {
            int iResult;
            byte bFunction = (byte)(204 + btProfile + btSwitch * 4);
            byte[] btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SwitchActionRead reads for the same profile and switch.
        /// </summary>
        public void SwitchActionWrite(byte bAddress, bool bExtended, byte btProfile, byte btSwitch, byte byteValue)
        {
            byte bFunction = (byte)(204 + btProfile + btSwitch * 4);
            enhancedSet(bFunction, bAddress, 221, byteValue, bExtended);
        }

        /// <summary>
        /// Register 183 + btProfile, always enhanced; profile 2 gives 185.
        /// </summary>
        public byte SwitchSequenceOverrideModeRead(byte bAddress, byte btProfile)
        {
            int iResult;
            byte[] btResult;
            bool bExtended = true;
            byte bFunction = (byte)(183 + btProfile);
            btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SwitchSequenceOverrideModeRead reads.
        /// </summary>
        public void SwitchSequenceOverrideModeWrite(byte bAddress, byte btProfile, byte byteValue)
        {
            byte bFunction = (byte)(183 + btProfile);
            bool bExtended = true;
            enhancedSet(bFunction, bAddress, 221, byteValue, bExtended);
        }

        /// <summary>
        /// Register 187 + btProfile, always enhanced.
        /// </summary>
        public byte SwitchSequenceOverrideTimeRead(byte bAddress, byte btProfile)
        {
            int iResult;
            byte[] btResult;
            byte bFunction = (byte)(187 + btProfile);
            bool bExtended = true;
            btResult = enhancedQuery(254, bAddress, 221, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes the register SwitchSequenceOverrideTimeRead reads.
        /// </summary>
        public void SwitchSequenceOverrideTimeWrite(byte bAddress, byte btProfile, byte byteValue)
        {
            byte bFunction = (byte)(187 + btProfile);
            bool bExtended = true;
            enhancedSet(bFunction, bAddress, 221, byteValue, bExtended);
        }

        /// <summary>
        /// Unlike the register reads, 145 goes in DTR2 and DTR stays unwritten, so the command
        /// number itself selects the answer; the whole reply is returned.
        /// </summary>
        public byte[] QueryBallastExtended(byte bAddress, bool bExtended)
        {
            byte cmd = 145;
            byte[] reply = enhancedQuery(cmd, bAddress, 221, -2, bExtended);
            return reply;
        }

        /// <summary>
        /// Sends the same frame as QueryBallastExtended in enhanced mode, then reports true only
        /// when the low two bits of reply[0] equal 1: 0x05 gives true, 0x03 false. An exception
        /// from indexing, such as a null or empty reply, leaves it false.
        /// </summary>
        public bool QueryAddressEnhanced(byte bAddress)
        {
            byte cmd = 145;
            byte[] reply;
            bool bResult = false;
            reply = enhancedQuery(cmd, bAddress, 221, -2, true);
            try
            {
                bResult = ((reply[0] & 0x03) == 1);
            }
            catch (Exception) { }
            return bResult;
        }

        /// <summary>
        /// Stages only DTR1 = 187 and sends the trigger to first byte 255 twice, without the
        /// address encoding the helpers apply; the reply reference passed in is null and nothing is
        /// read from it.
        /// </summary>
        public void PreProgramExtended()
        {
            byte cmd = 187;
            WriteDtrAll(-2, cmd, -2);
            byte[] reply = null;
            m_DaliSkt.DaliSend(0x00, 255, false, 221, ref reply);
            m_DaliSkt.DaliSend(0x00, 255, false, 221, ref reply);
        }

        /// <summary>
        /// Sends register 0xA0 with DTR 255 to address 255 twice in a row; the address encodes to
        /// 511 and goes out as byte 255.
        /// </summary>
        public void Inhibit()
        {
            enhancedSet(0xA0, 255, 221, 255, true);
            enhancedSet(0xA0, 255, 221, 255, true);
        }

        /// <summary>
        /// Same double send with register 0xA1 and DTR 255.
        /// </summary>
        public void InhibitReset()
        {
            enhancedSet(0xA1, 255, 221, 255, true);
            enhancedSet(0xA1, 255, 221, 255, true);
        }

        /// <summary>
        /// Takes enhancedQuery's plain path: DTR 1, DTR1 255, DTR2 0x9F, then type 0 because 255 is
        /// above 63, with first byte 255; the reply is discarded.
        /// </summary>
        public void EnableExtended()
        {
            enhancedQuery(0x9F, 255, 221, 1, false);
        }

        /// <summary>
        /// Turns fTarget into a 16-bit code with scale nLevel / 65535 and writes its low and high
        /// bytes to register 200 + Profile, choosing each half first through register 199. With
        /// nLevel 1000 and fTarget 500 the scale is about 0.015259, the code 32767.5, the high byte
        /// 127 and the low byte (byte)255.5 = 255. The two bytes carry codes only up to 65535.
        /// </summary>
        public void SensorPELuxTargetWrite(byte bAddress, byte Profile, int nLevel, float fTarget)
        {
            byte bFunctionPart0 = (byte)(200 + Profile);
            byte bPart0, bPart1;

            float fPart1 = nLevel;
            fPart1 = fPart1 / 65535.0F;
            float luxcode = fTarget / fPart1;

            // The integer part of code / 256 becomes the high byte and the remainder the low byte.
            bPart1 = (byte)((luxcode / 256.0F));
            bPart0 = (byte)(luxcode - (bPart1 * 256));
            // Each selector write must come just before its data write, or the byte lands in
            // whichever half was selected last.
            enhancedSet(199, bAddress, 222, 0, true);
            enhancedSet(bFunctionPart0, bAddress, 222, bPart0, true);
            enhancedSet(199, bAddress, 222, 1, true);
            enhancedSet(bFunctionPart0, bAddress, 222, bPart1, true);
        }

        /// <summary>
        /// Reverses SensorPELuxTargetWrite: combines the two bytes as high × 256 + low and
        /// multiplies by nRange / 65535, with no rounding. High 127 and low 255 with nRange 1000
        /// give 32767 × 0.015259, about 500.
        /// </summary>
        public void SensorPELuxTargeRead(byte bAddress, byte Profile, int nRange, out float fTargetLux)
        {
            byte bFunction = (byte)(200 + Profile);
            byte[] btResult;
            float fValue, fValueh;
            fValue = nRange;
            fValue = fValue / 65535.0F;

            // bFunction already includes Profile from its declaration. Register 199 selects which
            // half the query returns: 0 for the low byte, then 1 for the high byte, matching the
            // write path.
            enhancedSet(199, bAddress, 222, 0, true);
            btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            fTargetLux = btResult[1];
            enhancedSet(199, bAddress, 222, 1, true);
            btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            fValueh = btResult[1];
            fValueh = fValueh * 256;
            fValueh = fValueh + fTargetLux;
            fTargetLux = fValue * fValueh;
        }

        /// <summary>
        /// Same two-byte write as SensorPELuxTargetWrite, but with a fixed scale of 1000 / 65536
        /// and register 184. A 100 lux target gives code 6553.6, high byte 25 and low byte
        /// (byte)153.6 = 153.
        /// </summary>
        public void SensorLuxTwiligthOnTargetWrite(byte bAddress, float fTarget)
        {
            byte bFunctionPart0 = 184;
            byte bPart0, bPart1;

            float fPart1 = 1000.0F;
            fPart1 = fPart1 / 65536.0F;
            float luxcode = fTarget / fPart1;

            bPart1 = (byte)((luxcode / 256.0F));
            bPart0 = (byte)(luxcode - bPart1 * 256);
            enhancedSet(199, bAddress, 222, 0, true);
            enhancedSet(bFunctionPart0, bAddress, 222, bPart0, true);
            enhancedSet(199, bAddress, 222, 1, true);
            enhancedSet(bFunctionPart0, bAddress, 222, bPart1, true);
        }

        /// <summary>
        /// Reads register 184 low half then high half, scales by 1000 / 65536 and rounds: bytes 153
        /// and 25 give 6553 × 0.0152588, about 99.99, which becomes 100.
        /// </summary>
        public void SensorLuxTwiligthOnRead(byte bAddress, out float fTargetLux)
        {
            byte bFunction = (byte)(184);
            byte[] btResult;
            float fValue, fValueh;
            fValue = 1000.0F;
            fValue = fValue / 65536.0F;

            enhancedSet(199, bAddress, 222, 0, true);
            btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            fTargetLux = btResult[1];
            enhancedSet(199, bAddress, 222, 1, true);
            btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            fValueh = btResult[1];
            fValueh = fValueh * 256;
            fValueh = fValueh + fTargetLux;
            fTargetLux = fValue * fValueh;
            // Convert.ToInt32 rounds to the nearest whole number, halves to even, so 2.5 reads as
            // 2; fractional targets written earlier read back as whole numbers.
            fTargetLux = Convert.ToInt32(fTargetLux);
        }

        /// <summary>
        /// Same scale and byte split as the twilight-on write, stored in register 185.
        /// </summary>
        public void SensorLuxTwiligthOffTargetWrite(byte bAddress, float fTarget)
        {
            byte bFunctionPart0 = 185;
            byte bPart0, bPart1;

            float fPart1 = 1000.0F;
            fPart1 = fPart1 / 65536.0F;
            float luxcode = fTarget / fPart1;

            bPart1 = (byte)((luxcode / 256.0F));
            bPart0 = (byte)(luxcode - bPart1 * 256);
            enhancedSet(199, bAddress, 222, 0, true);
            enhancedSet(bFunctionPart0, bAddress, 222, bPart0, true);
            enhancedSet(199, bAddress, 222, 1, true);
            enhancedSet(bFunctionPart0, bAddress, 222, bPart1, true);
        }

        /// <summary>
        /// Reads register 185 the same way SensorLuxTwiligthOnRead reads 184, rounding included.
        /// </summary>
        public void SensorLuxTwiligthOffRead(byte bAddress, out float fTargetLux)
        {
            byte bFunction = (byte)(185);
            byte[] btResult;
            float fValue, fValueh;
            fValue = 1000.0F;
            fValue = fValue / 65536.0F;

            enhancedSet(199, bAddress, 222, 0, true);
            btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            fTargetLux = btResult[1];
            enhancedSet(199, bAddress, 222, 1, true);
            btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            fValueh = btResult[1];
            fValueh = fValueh * 256;
            fValueh = fValueh + fTargetLux;
            fTargetLux = fValue * fValueh;
            fTargetLux = Convert.ToInt32(fTargetLux);
        }

        /// <summary>
        /// Register 183 under 222; the sequence override mode uses 183 + profile under 221.
        /// </summary>
        public byte SensorPETwilightEnableRead(byte bAddress)
        {
            int iResult;
            byte bFunction = (byte)(183);
            byte[] btResult;
            bool bExtended = true;
            btResult = enhancedQuery(254, bAddress, 222, bFunction, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Writes register 183 under 222, always enhanced.
        /// </summary>
        public void SensorPETwilightEnableWrite(byte bAddress, byte byteValue)
        {
            byte bFunction = (byte)(183);
            bool bExtended = true;
            enhancedSet(bFunction, bAddress, 222, byteValue, bExtended);
        }

        /// <summary>
        /// Reads registers 21 and 22 directly as low and high bytes, with no register 199
        /// selection, then scales high × 256 + low by nRange / 65535; high 10, low 0 with nRange
        /// 65535 gives 2560.
        /// </summary>
        public void SensorPECurrentLux(byte bAddress, int nRange, out float fTargetLux)
        {
            byte[] btResult;
            float fValue, fValueh;
            fValue = nRange;
            fValue = fValue / 65535.0F;
            btResult = enhancedQuery(254, bAddress, 222, 21, true);
            fTargetLux = btResult[1];
            btResult = enhancedQuery(254, bAddress, 222, 22, true);
            fValueh = btResult[1];
            fValueh = fValueh * 256;
            fValueh = fValueh + fTargetLux;
            fTargetLux = fValue * fValueh;
        }
        /// <summary>
        /// Writes register 253 under 222; AdvancedFunctionRead instead sends 253 as a command under
        /// 221.
        /// </summary>
        public void SensorPELuxRangeWrite(byte bAddress,  byte bRange)
        {
            byte bFunction = (byte)(253);
            enhancedSet(bFunction, bAddress, 222, bRange, true);
        }

        /// <summary>
        /// Reads register 253, the one SensorPELuxRangeWrite writes; its three arguments tell it
        /// apart from the other SensorPELuxTargeRead overload.
        /// </summary>
        public void SensorPELuxTargeRead(byte bAddress, byte Profile, out byte btRange)
        {
            byte bFunction = (byte)(253);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            btRange = btResult[1];
        }

        /// <summary>
        /// Register 193 under 222, always enhanced.
        /// </summary>
        public void SensorPEStepRateWrite(byte bAddress,  byte bRange)
        {
            byte bFunction = (byte)(193);
            enhancedSet(bFunction, bAddress, 222, bRange, true);
        }
        /// <summary>
        /// Reads register 193 into the out parameter.
        /// </summary>
        public void SensorPEStepRateRead(byte bAddress, out byte btRange)
        {
            byte bFunction = (byte)(193);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            btRange = btResult[1];
        }


        /// <summary>
        /// Register 192 under 222, always enhanced.
        /// </summary>
        public void SensorPELightActionTimeWrite(byte bAddress,  byte bRange)
        {
            byte bFunction = (byte)(192);
            enhancedSet(bFunction, bAddress, 222, bRange, true);
        }
        /// <summary>
        /// Reads register 192 into the out parameter.
        /// </summary>
        public void SensorPELightActionTimeRead(byte bAddress, out byte btRange)
        {
            byte bFunction = (byte)(192);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            btRange = btResult[1];
        }


        /// <summary>
        /// Register 191 under 222, always enhanced.
        /// </summary>
        public void SensorPELuxToleranceWrite(byte bAddress,  byte bRange)
        {
            byte bFunction = (byte)(191);
            enhancedSet(bFunction, bAddress, 222, bRange, true);
        }

        /// <summary>
        /// Reads register 191 under 222 into the out parameter.
        /// </summary>
        public void SensorPELuxToleranceRead(byte bAddress, out byte btRange)
        {
            byte bFunction = (byte)(191);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            btRange = btResult[1];
        }

        //************************** SPECIAL CMD *****************//
        public byte QueryEnhancedDeviceType(byte bAddress, bool bExtended, out byte[] btResult)
        {
            // Sends 0x99 as the command in DTR2 with DTR unwritten, hands out the full reply
            // through btResult and returns reply[1].
            int iResult;
            byte cmd = 0x99;
            btResult = enhancedQuery(cmd, bAddress, 221, -2, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// 0xFE with DTR 1 is the same frame the register reads build, so this reads register 1
        /// under 221.
        /// </summary>
        public byte QuerySwitchCount(byte bAddress, bool bExtended, out byte[] btResult)
        {
            int iResult;
            byte cmd = 0xFE;
            btResult = enhancedQuery(cmd, bAddress, 221, 1, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Command 0xC0 with DTR unwritten; returns reply[1] and the full reply.
        /// </summary>
        public byte QueryEnhancedGroupLower(byte bAddress, bool bExtended, out byte[] btResult)
        {
            int iResult;
            byte cmd = 0xC0;
            btResult = enhancedQuery(cmd, bAddress, 221, -2, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Command 0xC1, built the same way as QueryEnhancedGroupLower.
        /// </summary>
        public byte QueryEnhancedGroupUpper(byte bAddress, bool bExtended, out byte[] btResult)
        {
            int iResult;
            byte cmd = 0xC1;
            btResult = enhancedQuery(cmd, bAddress, 221, -2, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Stages DTR1 = 0xB7 and DTR2 = (bAddress &lt;&lt; 1) | 1, the reverse of the helpers,
        /// which put the address in DTR1, then sends type 0 with first byte 0 and second byte 221;
        /// bAddress 10 stages DTR2 as 21.
        /// </summary>
        public void ProgramShortAddressEnhanced(byte bAddress)
        {
            byte cmd = 0xB7;
            byte[] reply = new byte[3];
            byte cmd1, cmd2;
            cmd2 = 0;

            WriteDtrAll(-2, cmd, (bAddress << 1) | 1);
            cmd1 = 0;
            m_DaliSkt.DaliSend(cmd1, cmd2, false, 221, ref reply);

        }

        /// <summary>
        /// Writes 0xFF into register 0x80 for the device at bAddress.
        /// </summary>
        public void ClearShortAddressEnhanced(byte bAddress)
        {
            byte cmd = 0x80;
            enhancedSet(cmd, bAddress, 221, 0xFF, true);

        }

        /// <summary>
        /// Encodes the new address as (newAddress &lt;&lt; 1) + 1 and writes it to register 0x80,
        /// so address 7 goes out as 15. The shifted value is cast back to byte, so 128 becomes 0
        /// before the increment and is sent as 1.
        /// </summary>
        public void ChangeShortAddressEnhanced(byte bAddress, byte newAddress)
        {
            byte cmd = 0x80;
            newAddress = (byte)(newAddress << 1);
            newAddress++;
            enhancedSet(cmd, bAddress, 0xDD, newAddress, true);
        }

        /// <summary>
        /// Command 0xB9, built like the other special queries.
        /// </summary>
        public byte VerifyEnhancedShortAddress(byte bAddress, bool bExtended, out byte[] btResult)
        {
            int iResult;
            byte cmd = 0xB9;
            btResult = enhancedQuery(cmd, bAddress, 221, -2, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Command 0xBB; returns the full reply without picking an index.
        /// </summary>
        public byte[] QueryShortAddressExtended(byte bAddress, bool bExtended)
        {
            byte cmd = 0xBB;
            byte[] reply = enhancedQuery(cmd, bAddress, 221, -2, bExtended);
            return reply;
        }

        /// <summary>
        /// Sends 0x8F with address -2, which encodes to (-2 &lt;&lt; 1) | 1 = -3, so WriteDtrAll
        /// leaves DTR1 unwritten and only DTR 255 and DTR2 go out. Then stages 0x9F with DTR 1 for
        /// address 255 and ends with Inhibit's two 0xA0 frames.
        /// </summary>
        public void InitFindNew()
        {
            byte cmd = 0x8F;
            enhancedSet(cmd, -2, 0xDD, 255, true);
            cmd = 0x9F;
            enhancedSet(cmd, 255, 0xDD, 1, true);
            Inhibit();
        }

        /// <summary>
        /// Reads register 0xC7 under 221 in enhanced mode; ProfileSet writes it.
        /// </summary>
        public byte ProfileGet(byte bAddress)
        {
            byte btProfile;
            byte[] btResult = enhancedQuery(254, bAddress, 221, 0xC7, true);
            btProfile = btResult[1];
            return btProfile;
        }

        /// <summary>
        /// Writes bProfile into register 0xC7 in enhanced mode.
        /// </summary>
        public void ProfileSet(byte bAddress, byte bProfile)
        {
            byte cmd = 0xC7;
            enhancedSet(cmd, bAddress, 221, bProfile, true);
        }

        /// <summary>
        /// Clears register 198 first, blocks the calling thread for 100 ms, then writes 0x05 for
        /// sequence 0 or 0x15 for any other SeqID to register 42.
        /// </summary>
        public void SwitchRunSequence(byte bAddress, byte SeqID)
        {
            byte btResult;
            if (SeqID == 0)
                btResult = 0x05;
            else
                btResult = 0x15;

            enhancedSet(198, bAddress, 221, 0, true);
            System.Threading.Thread.Sleep(100);
            enhancedSet(42, bAddress, 221, btResult, true);
        }

        /// <summary>
        /// Returns 0xFF for inputs up to 128, including 128 itself; above that it clears bit 7 and
        /// halves, undoing the (address &lt;&lt; 1) | 1 encoding: 0x8B (139) becomes 0x0B = 11,
        /// then 5.
        /// </summary>
        public byte DecodeSelect(byte Selected)
        {
            byte bResult = 0xFF;
            if (Selected > 128)
            {
                bResult = Selected;
                bResult &= 0x7F;
                bResult /= 2;
            }
            return bResult;
        }

        /// <summary>
        /// Writes six timing values to registers 0xF4 to 0xF7, 0x9A and 0x96, one enhancedSet call
        /// each in that order.
        /// </summary>
        public void SwitchTimingWrite(byte bAddress, byte Deboune, byte ShortPress, byte LongPressStart, byte LongPressRepeat, byte ReleaseDebounce, byte MaxShortTime)
        {
            enhancedSet(0xF4, bAddress, 221, Deboune, true);
            enhancedSet(0xF5, bAddress, 221, ShortPress, true);
            enhancedSet(0xF6, bAddress, 221, LongPressStart, true);
            enhancedSet(0xF7, bAddress, 221, LongPressRepeat, true);
            enhancedSet(0x9A, bAddress, 221, ReleaseDebounce, true);
            enhancedSet(0x96, bAddress, 221, MaxShortTime, true);
        }

        /// <summary>
        /// Reads the same six registers in the order SwitchTimingWrite writes them.
        /// </summary>
        public void SwitchTimingRead(byte bAddress, out byte Deboune, out byte ShortPress, out byte LongPressStart, out byte LongPressRepeat, out byte ReleaseDebounce, out byte MaxShortTime)
        {
            byte[] btResult = enhancedQuery(254, bAddress, 221, 0xF4, true);
            Deboune = btResult[1];

            btResult = enhancedQuery(254, bAddress, 221, 0xF5, true);
            ShortPress = btResult[1];

            btResult = enhancedQuery(254, bAddress, 221, 0xF6, true);
            LongPressStart = btResult[1];

            btResult = enhancedQuery(254, bAddress, 221, 0xF7, true);
            LongPressRepeat = btResult[1];

            btResult = enhancedQuery(254, bAddress, 221, 0x9A, true);
            ReleaseDebounce = btResult[1];

            btResult = enhancedQuery(254, bAddress, 221, 0x96, true);
            MaxShortTime = btResult[1];
        }

        /// <summary>
        /// Each sequence takes five consecutive registers from 0xA6 + 5 × SeqID: sequence 0 uses
        /// 0xA6 to 0xAA, sequence 1 uses 0xAB to 0xAF. From SeqID 18 the sum passes 255 and
        /// WriteDtrAll keeps only its low byte, so 0xA6 + 90 = 256 is sent as 0.
        /// </summary>
        public void UserSequenceWrite(byte bAddress, byte SeqID, byte Cmd1, byte Delay1, byte Cmd2, byte Delay2, byte Cmd3)
        {
            byte offset = (byte)(SeqID * 5);

            enhancedSet(0xA6 + offset, bAddress, 221, Cmd1, true);
            enhancedSet(0xA7 + offset, bAddress, 221, Delay1, true);
            enhancedSet(0xA8 + offset, bAddress, 221, Cmd2, true);
            enhancedSet(0xA9 + offset, bAddress, 221, Delay2, true);
            enhancedSet(0xAA + offset, bAddress, 221, Cmd3, true);
        }

        /// <summary>
        /// Reads the five registers UserSequenceWrite fills, in the same order and with the same
        /// offset.
        /// </summary>
        public void UserSequenceRead(byte bAddress, byte SeqID, out byte Cmd1, out byte Delay1, out byte Cmd2, out byte Delay2, out byte Cmd3)
        {
            byte[] btResult;

            byte offset = (byte)(SeqID * 5);

            btResult = enhancedQuery(254, bAddress, 221, 0xA6 + offset, true);
            Cmd1 = btResult[1];

            btResult = enhancedQuery(254, bAddress, 221, 0xA7 + offset, true);
            Delay1 = btResult[1];

            btResult = enhancedQuery(254, bAddress, 221, 0xA8 + offset, true);
            Cmd2 = btResult[1];

            btResult = enhancedQuery(254, bAddress, 221, 0xA9 + offset, true);
            Delay2 = btResult[1];

            btResult = enhancedQuery(254, bAddress, 221, 0xAA + offset, true);
            Cmd3 = btResult[1];
        }

        /// <summary>
        /// Goes through indirect registers: 0x22 picks block Profile + 8, 0x23 picks an index 0 to
        /// 4, and 0x24 carries the data for that index, so Profile 0 selects block 8. Each index
        /// write must come before its data write; the five slots hold Cmd1, Delay1, Cmd2, Delay2
        /// and Cmd3 in that order.
        /// </summary>
        public void ProfileSequenceWrite(byte bAddress, byte Profile, byte Cmd1, byte Delay1, byte Cmd2, byte Delay2, byte Cmd3)
        {
            enhancedSet(0x22, bAddress, 221, Profile + 8, true);
            enhancedSet(0x23, bAddress, 221, 0, true);
            enhancedSet(0x24, bAddress, 221, Cmd1, true);
            enhancedSet(0x23, bAddress, 221, 1, true);
            enhancedSet(0x24, bAddress, 221, Delay1, true);
            enhancedSet(0x23, bAddress, 221, 2, true);
            enhancedSet(0x24, bAddress, 221, Cmd2, true);
            enhancedSet(0x23, bAddress, 221, 3, true);
            enhancedSet(0x24, bAddress, 221, Delay2, true);
            enhancedSet(0x23, bAddress, 221, 4, true);
            enhancedSet(0x24, bAddress, 221, Cmd3, true);
        }

        /// <summary>
        /// Selects block Profile + 8, then for each index 0 to 4 sets 0x23 before reading 0x24, so
        /// each value comes from the slot just chosen.
        /// </summary>
        public void ProfileSequenceRead(byte bAddress, byte Profile, byte SeqID, out byte Cmd1, out byte Delay1, out byte Cmd2, out byte Delay2, out byte Cmd3)
        {
            byte[] btResult;

            enhancedSet(0x22, bAddress, 221, Profile + 8, true);

            enhancedSet(0x23, bAddress, 221, 0, true);
            btResult = enhancedQuery(254, bAddress, 221, 0x24, true);
            Cmd1 = btResult[1];

            enhancedSet(0x23, bAddress, 221, 1, true);
            btResult = enhancedQuery(254, bAddress, 221, 0x24, true);
            Delay1 = btResult[1];

            enhancedSet(0x23, bAddress, 221, 2, true);
            btResult = enhancedQuery(254, bAddress, 221, 0x24, true);
            Cmd2 = btResult[1];

            enhancedSet(0x23, bAddress, 221, 3, true);
            btResult = enhancedQuery(254, bAddress, 221, 0x24, true);
            Delay2 = btResult[1];

            enhancedSet(0x23, bAddress, 221, 4, true);
            btResult = enhancedQuery(254, bAddress, 221, 0x24, true);
            Cmd3 = btResult[1];
        }
        //**************************************************
        public byte AdvancedFunctionRead(byte bAddress)
        {
            // Sends 253 as the command in DTR2 with DTR unwritten, not as a register read the way
            // the three-argument SensorPELuxTargeRead reads 253.
            byte bFunction = (byte)253;
            byte[] btResult = enhancedQuery(bFunction, bAddress, 221, -2, true);
            byte bResult = btResult[1];
            return bResult;
        }

        //*************** A9 PE SENSOR ***************//
        public void SensorPEALLCWrite(byte bAddress, byte Target, byte byRatio)
        {
            // Target 1 to 4 maps to registers 244 to 247; Target 0 wraps (byte)(0 - 1) to 255,
            // giving 499, which goes out as 243.
            byte bFunction = (byte)(244 + (byte)(Target - 1));
            enhancedSet(bFunction, bAddress, 222, byRatio, true);
        }

        /// <summary>
        /// Reads the register SensorPEALLCWrite writes for the same Target.
        /// </summary>
        public void SensorPEALLCRead(byte bAddress, byte Target, out byte byRatio)
        {

            byte bFunction = (byte)(244 + (byte)(Target - 1));
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            byRatio = btResult[1];
        }

        /// <summary>
        /// Register 194 under 222, read in enhanced mode.
        /// </summary>
        public void SensorStatusRead(byte bAddress, out byte byStatus)
        {
            byte bFunction = (byte)(194);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            byStatus = btResult[1];
        }

        /// <summary>
        /// Register 182 under 222, always enhanced.
        /// </summary>
        public void SensorMotionTurnOnWrite(byte bAddress, byte btEnable)
        {
            byte bFunction = (byte)(182);
            enhancedSet(bFunction, bAddress, 222, btEnable, true);
        }
        /// <summary>
        /// Reads register 182 into the out parameter.
        /// </summary>
        public void SensorMotionTurnOnRead(byte bAddress, out byte btEnable)
        {
            byte bFunction = (byte)(182);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            btEnable = btResult[1];
        }

        /// <summary>
        /// Register 176 under 222, always enhanced.
        /// </summary>
        public void SensorTriggeredByOthersWrite(byte bAddress, byte btEnable)
        {
            byte bFunction = (byte)(176);
            enhancedSet(bFunction, bAddress, 222, btEnable, true);
        }
        /// <summary>
        /// Reads register 176 into the out parameter.
        /// </summary>
        public void SensorTriggeredByOthersRead(byte bAddress, out byte btEnable)
        {
            byte bFunction = (byte)(176);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            btEnable = btResult[1];
        }
        /// <summary>
        /// Register 178 under 222, always enhanced.
        /// </summary>
        public void SensorLastOnWrite(byte bAddress, byte btEnable)
        {
            byte bFunction = (byte)(178);
            enhancedSet(bFunction, bAddress, 222, btEnable, true);
        }
        /// <summary>
        /// Reads register 178 into the out parameter.
        /// </summary>
        public void SensorLastOnRead(byte bAddress, out byte btEnable)
        {
            byte bFunction = (byte)(178);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            btEnable = btResult[1];
        }
        /// <summary>
        /// Register 180 under 222, always enhanced.
        /// </summary>
        public void SensorOffOnSceneWrite(byte bAddress, byte btEnable)
        {
            byte bFunction = (byte)(180);
            enhancedSet(bFunction, bAddress, 222, btEnable, true);
        }
        /// <summary>
        /// Reads register 180 into the out parameter.
        /// </summary>
        public void SensorOffOnSceneRead(byte bAddress, out byte btEnable)
        {
            byte bFunction = (byte)(180);
            byte[] btResult = enhancedQuery(254, bAddress, 222, bFunction, true);
            btEnable = btResult[1];
        }

        //************************** SPECIAL：CMD ***********************//
        public byte QueryEnhancedVersionNumber(byte bAddress, bool bExtended, out byte[] btResult)
        {
            // Command 0x97 with DTR unwritten; returns reply[1] and the full reply.
            int iResult;
            byte cmd = 0x97;
            btResult = enhancedQuery(cmd, bAddress, 221, -2, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        public byte QueryEnhancedVersionNumberII(byte bAddress, bool bExtended, out byte[] btResult)
        {
            // Command 0xFF in DTR2 with DTR unwritten, built like QueryEnhancedVersionNumber.
            int iResult;
            byte cmd = 0xFF;
            btResult = enhancedQuery(cmd, bAddress, 221, -2, bExtended);
            iResult = btResult[1];
            return (byte)iResult;
        }

        /// <summary>
        /// Sets register 0x9D to 0 and 0x9E to 9, each frame sent twice through bDup, then issues
        /// command 197 twice. The first reply[1] is taken as the high byte and the second as the
        /// low byte, so the order of the two queries decides which byte is which.
        /// </summary>
        public void GetVersion(byte bAddress, out byte btLow, out byte btHigh)
        {
            enhancedSet(0x9D, bAddress, 221, 0, true, true);
            enhancedSet(0x9E, bAddress, 221, 9, true, true);
            byte[] iResult = enhancedQuery(197, bAddress, 221, -2, true);
            btHigh = iResult[1];
            iResult = enhancedQuery(197, bAddress, 221, -2, true);
            btLow = iResult[1];
            return;
        }

        /// <summary>
        /// Same setup as GetVersion with selector value 11, then four reads of command 197 stored
        /// from data[3] down to data[0].
        /// </summary>
        public UInt32 GetEnhancedSerialNumber(byte bAddress)
        {
            byte[] data = new byte[4];
            byte[] btResult;

            enhancedSet(157, bAddress, 221, 0, true, true);
            enhancedSet(158, bAddress, 221, 11, true, true);
            for (int i = 3; i >= 0; i--)
            {
                btResult = enhancedQuery(197, bAddress, 221, -2, true);
                data[i] = btResult[1];
            }
            // BitConverter follows machine byte order; on a little-endian machine reads 0x12,
            // 0x34, 0x56, 0x78 give 0x12345678, the first byte read being the most significant.
            UInt32 iRet = BitConverter.ToUInt32(data, 0);
            return iRet;
        }

        /// <summary>
        /// Writes 0x52 to register 41 under 221 for the device at bAddress.
        /// </summary>
        public void FactoryReset(byte bAddress)
        {
            byte cmd = 41;
            enhancedSet(cmd, bAddress, 221, 0x52, true);
        }
    }
}
