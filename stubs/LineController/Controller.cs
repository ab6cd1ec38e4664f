// Stand-in for the DCBM line controller: its configuration (as the search reply shows it and the
// configuration write sets it), its run/trace state, the status of its 128 groups, its two DALI
// lines, and the frames of TCP 1001 with the reply layouts the suite's client parses.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Text;

namespace LineController
{
    public class Controller
    {
        public IPAddress Address = IPAddress.Parse("127.0.0.2");
        public int ID = 1;
        public int DevicesPerLoop = 4;
        public byte GearType = 6;           // the control gear's device type (6 LED, 1 emergency …)
        public int NewPerLoop = 0;
        public string Enhanced = "switch,sensor";
        public int Alarms = 0;

        // What the search reply carries and the configuration write changes.
        public string Mac;
        public byte[] IP, Mask = { 255, 0, 0, 0 }, Gateway = new byte[4], DataIP = new byte[4];
        public int Port = 1001;
        public string Description = "DCBM stand-in", Location = "", SiteCode = "", LoopA = "Line A", LoopB = "Line B";
        public byte Status = 2;             // bit 1 run, bit 2 trace
        public int Version = 2700;
        public byte Level = 20;             // building level + 20, as the programs send it
        public byte UdpFlags = 0, Delay = 50, NVDelay = 10;

        /// <summary>Loop A and loop B.</summary>
        public readonly DaliLine[] Lines = new DaliLine[2];

        /// <summary>
        /// On/off of the controller's groups 1-128 (1-64 loop A, 65-128 loop B) as the last group
        /// command left it; a group whose DALI group (1-16 of its loop) has gear shows that gear.
        /// </summary>
        readonly bool[] m_GroupOn = new bool[129];

        public Controller(string[] args)
        {
            for (int i = 0; i + 1 < args.Length; i += 2)
            {
                string v = args[i + 1];
                switch (args[i])
                {
                    case "--ip": Address = IPAddress.Parse(v); break;
                    case "--id": ID = int.Parse(v); break;
                    case "--devices": DevicesPerLoop = int.Parse(v); break;
                    case "--type": GearType = byte.Parse(v); break;
                    case "--new": NewPerLoop = int.Parse(v); break;
                    case "--enhanced": Enhanced = v; break;
                    case "--alarms": Alarms = int.Parse(v); break;
                    case "--level": Level = (byte)(int.Parse(v) + 20); break;
                    case "--mac": Mac = v.ToUpper(); break;
                    default: throw new ArgumentException("unknown option " + args[i]);
                }
            }
            if (args.Length % 2 != 0)
                throw new ArgumentException("option without value: " + args[args.Length - 1]);
            IP = Address.GetAddressBytes();
            if (Mac == null)
                Mac = "00DC0000" + IP[2].ToString("X2") + IP[3].ToString("X2");
            string[] kinds = Enhanced.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
            for (int loop = 0; loop < Lines.Length; loop++)
            {
                DaliLine line = Lines[loop] = new DaliLine(ID * 10 + loop);
                uint serial = (uint)(ID * 10000 + loop * 1000);
                for (int a = 0; a < DevicesPerLoop + NewPerLoop; a++)
                    line.Gear.Add(new ControlGear(a < DevicesPerLoop ? (byte)a : (byte)0xFF, serial + (uint)a + 1) { DeviceType = GearType });
                for (int i = 0; i < kinds.Length; i++)      // "new-pir": one without a short address,
                {                                           // "pressed-pir": one whose button was pressed
                    string kind = kinds[i].Trim();
                    byte address = kind.StartsWith("new-") ? (byte)0xFF : (byte)i;
                    EnhancedDevice device = new EnhancedDevice(kind.Replace("new-", "").Replace("pressed-", ""), address, serial + 501 + (uint)i);
                    device.Pressed = kind.StartsWith("pressed-");
                    line.Enhanced.Add(device);
                }
            }
        }

        /// <summary>Handles one datagram on UDP 1235; returns the reply or null.</summary>
        public string HandleDatagram(string msg, IPEndPoint sender)
        {
            Console.WriteLine("UDP from {0}: {1}", sender, msg);
            if (msg.Length < 10 || msg[0] != '$')
                return null;
            int id;
            if (!int.TryParse(msg.Substring(1, 3), out id))
                return null;
            string cmd = msg.Substring(4, 3);
            string payload = msg.Substring(10);
            lock (this)
            {
                switch (cmd)
                {
                    case "502":
                        // Only a request (length 004) is answered: replies of other controllers
                        // and this one's own broadcast answers arrive here too.
                        if (msg.Substring(7, 3) == "004" && ForMe(id) && payload.Length >= 4)
                            return WhoAreYou(payload.Substring(0, 2), HexByte(payload, 2));
                        break;
                    case "501":
                        WriteConfiguration(payload);
                        break;
                    case "001":
                        if (ForMe(id))
                            SystemCommand(payload);
                        break;
                    case "015":
                        if (ForMe(id) && payload.Length >= 7)
                            GroupCommand(int.Parse(payload.Substring(0, 3)), HexByte(payload, 3), HexByte(payload, 5));
                        break;
                }
            }
            return null;
        }

        bool ForMe(int id)
        {
            return id == 0 || id == ID;
        }

        static byte HexByte(string s, int pos)
        {
            return byte.Parse(s.Substring(pos, 2), NumberStyles.HexNumber);
        }

        static string Hex(byte[] b)
        {
            return BitConverter.ToString(b).Replace("-", "");
        }

        static byte[] HexBytes(string s, int pos, int count)
        {
            byte[] b = new byte[count];
            for (int i = 0; i < count; i++)
                b[i] = HexByte(s, pos + 2 * i);
            return b;
        }

        /// <summary>
        /// The search reply. Filter 00 answers always, 01 only with alarms, 02 only without; a
        /// level other than FF must equal this controller's level byte.
        /// </summary>
        string WhoAreYou(string filter, byte level)
        {
            if ((filter == "01" && Alarms == 0) || (filter == "02" && Alarms > 0))
                return null;
            if (level != 0xFF && level != Level)
                return null;
            StringBuilder b = new StringBuilder();
            b.Append("00").Append(Mac).Append(Hex(IP)).Append(Hex(Mask));
            b.Append((Port & 0xFF).ToString("X2")).Append((Port >> 8).ToString("X2"));
            b.Append((ID & 0xFF).ToString("X2")).Append((ID >> 8).ToString("X2"));
            b.Append("001");    // type
            b.Append(Fixed(Description, 30)).Append(Fixed(Location, 10)).Append(Fixed(SiteCode, 10));
            b.Append(Fixed(LoopA, 10)).Append(Fixed(LoopB, 10));
            b.Append(Alarms.ToString("000")).Append(Status.ToString("X2")).Append(Version.ToString("0000"));
            b.Append(Level.ToString("X2")).Append(UdpFlags.ToString("X2"));
            b.Append(Hex(Gateway)).Append(Delay.ToString("X2")).Append(Hex(DataIP)).Append(NVDelay.ToString("X2"));
            return "$" + ID.ToString("000") + "502" + b.Length.ToString("000") + b + "00*";
        }

        static string Fixed(string s, int width)
        {
            return s.Length >= width ? s.Substring(0, width) : s.PadRight(width);
        }

        /// <summary>
        /// The configuration write: MAC(12) IP(8) mask(8) port(4) ID(4) description(30)
        /// location(10) site(10) loop A(10) loop B(10) status(2) level(2) flags(2) gateway(8)
        /// delay(2) data IP(8) NV delay(2). Only the controller whose MAC it names takes it.
        /// </summary>
        void WriteConfiguration(string body)
        {
            if (body.Length < 132 || string.Compare(body.Substring(0, 12), Mac, true) != 0)
                return;
            IP = HexBytes(body, 12, 4);
            Mask = HexBytes(body, 20, 4);
            Port = HexByte(body, 28) | HexByte(body, 30) << 8;
            ID = HexByte(body, 32) | HexByte(body, 34) << 8;
            Description = body.Substring(36, 30).TrimEnd();
            Location = body.Substring(66, 10).TrimEnd();
            SiteCode = body.Substring(76, 10).TrimEnd();
            LoopA = body.Substring(86, 10).TrimEnd();
            LoopB = body.Substring(96, 10).TrimEnd();
            Status = HexByte(body, 106);
            Level = HexByte(body, 108);
            UdpFlags = HexByte(body, 110);
            Gateway = HexBytes(body, 112, 4);
            Delay = HexByte(body, 120);
            DataIP = HexBytes(body, 122, 4);
            NVDelay = HexByte(body, 130);
            Console.WriteLine("configuration written: ID {0}, {1}, \"{2}\"", ID, new IPAddress(IP), Description);
        }

        /// <summary>Node 001 sets run mode, node 003 trace; the last digit is on/off.</summary>
        public void SystemCommand(string payload)
        {
            if (payload.Length < 4)
                return;
            byte bit = payload.StartsWith("001") ? (byte)2 : payload.StartsWith("003") ? (byte)4 : (byte)0;
            if (payload[3] == '1')
                Status |= bit;
            else
                Status &= (byte)~bit;
        }

        /// <summary>
        /// A group command: group 1-128, command 0x80 + type (0 DALI command, 1 arc level) and
        /// its value, sent to the DALI group of its loop. Other types (sequences, profiles …) are
        /// printed only.
        /// </summary>
        public void GroupCommand(int group, byte command, byte value)
        {
            int type = command & 0x7F;
            if (group < 1 || group > 128 || type > 1)
                return;
            int g = (group - 1) % 64;
            if (g < 16)
                Lines[(group - 1) / 64].Forward((byte)(0x80 + 2 * g + (type == 0 ? 1 : 0)), value);
            if (type == 1 && value != 0xFF)
                m_GroupOn[group] = value != 0;
            else if (type == 0 && value == 0)
                m_GroupOn[group] = false;
            else if (type == 0 && (value == 5 || value == 6 || value == 8 || (value >= 16 && value < 32)))
                m_GroupOn[group] = true;
            Console.WriteLine("group {0} {1}", group, GroupOn(group) ? "on" : "off");
        }

        bool GroupOn(int group)
        {
            int g = (group - 1) % 64;
            List<ControlGear> members = Lines[(group - 1) / 64].Gear.Where(x => g < 16 && (x.Groups & 1 << g) != 0).ToList();
            return members.Count > 0 ? members.Any(x => x.Level != 0) : m_GroupOn[group];
        }

        /// <summary>16 groups of a bank (1-8): status (0x80 enabled, 0x01 on) and timer, 4 hex each.</summary>
        string GroupStatus(int bank)
        {
            StringBuilder b = new StringBuilder();
            for (int g = (bank - 1) * 16 + 1; g <= bank * 16; g++)
            {
                int status = g < 1 || g > 128 ? 0 : GroupOn(g) ? 0x81 : 0x80;
                b.Append(status.ToString("X2")).Append("00");
            }
            return b.ToString();
        }

        /// <summary>The gear of point/ballast p (0-based): loop p / 64, short address p % 64.</summary>
        ControlGear GearOf(int p)
        {
            return p >= 0 && p < 128 ? Lines[p / 64].GearAt(p % 64) : null;
        }

        /// <summary>
        /// One request frame of TCP 1001 ("$" ctrl(3) cmd(3) len(3) payload "00*"); returns the
        /// one reply, its payload from offset 10.
        /// </summary>
        public byte[] HandleFrame(string frame)
        {
            string cmd = frame.Length >= 10 ? frame.Substring(4, 3) : "";
            string p = frame.Length > 10 ? frame.Substring(10) : "";
            int bank;
            int.TryParse(p.Length >= 3 ? p.Substring(0, 3) : "", out bank);
            StringBuilder b = new StringBuilder();
            lock (this)
            {
                switch (cmd)
                {
                    case "130":
                        return Reply(cmd, DaliFrame(p), frame);
                    case "126":
                        b.Append(bank.ToString("000")).Append("00").Append(GroupStatus(bank));
                        break;
                    case "044":     // points: comms (00 answers, 01 none), status, level
                        b.Append(bank.ToString("000")).Append("00");
                        for (int i = (bank - 1) * 16; i < bank * 16; i++)
                        {
                            ControlGear g = GearOf(i);
                            b.Append(g == null ? "0100FF" : "00" + g.Status.ToString("X2") + g.Level.ToString("X2"));
                        }
                        break;
                    case "042":     // lamp hours, 5 hex each
                        b.Append(bank.ToString("000")).Append("00");
                        for (int i = (bank - 1) * 16; i < bank * 16; i++)
                        {
                            ControlGear g = GearOf(i);
                            b.Append((g == null ? 0 : g.LampHours).ToString("X5"));
                        }
                        break;
                    case "008":     // clock from offset 12: year month day hour minute second, standard, flags
                        b.Append("00").Append(DateTime.Now.ToString("yyMMddHHmmss")).Append("0000");
                        break;
                    case "001":
                        if (p.StartsWith("002"))      // version: software from 17, ROM from 36
                            b.Append("002    ").Append(("v" + Version).PadRight(19)).Append("ROM v1.00");
                        else
                            SystemCommand(p);
                        break;
                    case "047":     // backup / restore the settings of ballast 1-128
                    case "048":
                        ControlGear gear = GearOf(bank - 1);
                        if (gear != null && cmd == "047")
                        {
                            ControlGear copy = new ControlGear(0xFF, 0);
                            copy.CopySettings(gear);
                            Lines[(bank - 1) / 64].Backups[gear.ShortAddress] = copy;
                        }
                        else if (gear != null && Lines[(bank - 1) / 64].Backups.ContainsKey(gear.ShortAddress))
                            gear.CopySettings(Lines[(bank - 1) / 64].Backups[gear.ShortAddress]);
                        break;
                }
            }
            return Reply(cmd, b.ToString(), frame);
        }

        /// <summary>
        /// The DALI bus frame: loop(1) type(2 hex, 83 answer expected, A3 timeout) address(2)
        /// command(2) XOR(2) repeat(1). The reply holds header, data, spare at 13-15: 0x51 data,
        /// 0x50 done, 0x52 no device answered, 0x53 collision (or a bad checksum, data 1). With
        /// A3 the timeout is waited out: a gear's answer is reported, and no answer is "done".
        /// </summary>
        string DaliFrame(string p)
        {
            if (p.Length < 10)
                return "";
            int loop = p[0] - '0';
            byte type = HexByte(p, 1), address = HexByte(p, 3), command = HexByte(p, 5);
            byte header = 0x52, data = 0;
            if (HexByte(p, 7) != (type ^ address ^ command))
            {
                header = 0x53;
                data = 1;
            }
            else if (loop >= 0 && loop < Lines.Length)
            {
                List<byte> answers = Lines[loop].Forward(address, command);
                if (answers.Distinct().Count() > 1)
                    header = 0x53;
                else if (answers.Count > 0)
                {
                    header = 0x51;
                    data = answers[0];
                }
                else if ((type & 0x20) != 0)
                    header = 0x50;
            }
            return p.Substring(0, 1) + "00" + (char)header + (char)data + (char)0;
        }

        byte[] Reply(string cmd, string body, string request)
        {
            string r = "$" + ID.ToString("000") + cmd + body.Length.ToString("000") + body + "00*";
            Console.WriteLine("TCP {0} -> {1}", request, cmd == "130" ? BitConverter.ToString(r.Skip(13).Take(3).Select(c => (byte)c).ToArray()) : r);
            return r.Select(c => (byte)c).ToArray();
        }
    }
}
