// Part of the SQL Server stand-in: writes the TDS tokens of its replies and reads the parameters of
// an RPC request, in the types that SqlClient sends.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace SqlServerStandIn
{
    class TokenWriter
    {
        static readonly DateTime SqlEpoch = new DateTime(1900, 1, 1);
        readonly MemoryStream m_Buffer = new MemoryStream();
        readonly BinaryWriter m_Writer;

        public TokenWriter()
        {
            m_Writer = new BinaryWriter(m_Buffer, Encoding.Unicode);
        }

        public byte[] ToArray()
        {
            return m_Buffer.ToArray();
        }

        public void Bytes(byte[] bytes)
        {
            m_Writer.Write(bytes);
        }

        public static byte[] BVarchar(string text)
        {
            byte[] chars = Encoding.Unicode.GetBytes(text);
            byte[] bytes = new byte[chars.Length + 1];
            bytes[0] = (byte)text.Length;
            chars.CopyTo(bytes, 1);
            return bytes;
        }

        public static byte[] BVarbyte(byte[] value)
        {
            byte[] bytes = new byte[value.Length + 1];
            bytes[0] = (byte)value.Length;
            value.CopyTo(bytes, 1);
            return bytes;
        }

        /// <summary>A token with a two-byte length.</summary>
        public void Token(byte token, byte[] data)
        {
            m_Writer.Write(token);
            if (token != 0x79)
                m_Writer.Write((ushort)data.Length);
            m_Writer.Write(data);
        }

        public void EnvChange(byte type, byte[] newValue, byte[] oldValue)
        {
            byte[] data = new byte[1 + newValue.Length + oldValue.Length];
            data[0] = type;
            newValue.CopyTo(data, 1);
            oldValue.CopyTo(data, 1 + newValue.Length);
            Token(0xE3, data);
        }

        public void Done(byte token, ushort status, ushort command, long count)
        {
            m_Writer.Write(token);
            m_Writer.Write(status);
            m_Writer.Write(command);
            m_Writer.Write(count);
        }

        /// <summary>An error of class 16, which SqlClient throws as SqlException.</summary>
        public void Error(int number, string message)
        {
            TokenWriter data = new TokenWriter();
            data.m_Writer.Write(number);
            data.m_Writer.Write((byte)1);
            data.m_Writer.Write((byte)16);
            data.m_Writer.Write((ushort)message.Length);
            data.m_Writer.Write(Encoding.Unicode.GetBytes(message));
            data.Bytes(BVarchar("127.0.0.1"));
            data.Bytes(BVarchar(""));
            data.m_Writer.Write(1);
            Token(0xAA, data.ToArray());
        }

        public void ColMetadata(Result result, byte[] collation)
        {
            m_Writer.Write((byte)0x81);
            m_Writer.Write((ushort)result.Names.Length);
            for (int i = 0; i < result.Names.Length; i++)
            {
                // Every column is sent with user type 0 and marked nullable and updatable,
                // whatever the SQLite result holds, while SQL Server reports each column's own
                // flags.
                m_Writer.Write(0);                  // user type
                m_Writer.Write((ushort)0x0009);     // nullable, updatable
                SqlType type = result.Types[i];
                switch (type)
                {
                    case SqlType.Bit: Bytes(new byte[] { 0x68, 1 }); break;
                    case SqlType.Float: Bytes(new byte[] { 0x6D, 8 }); break;
                    case SqlType.DateTime: Bytes(new byte[] { 0x6F, 8 }); break;
                    // VARBINARY and NVARCHAR columns are always declared with an 8000-byte maximum
                    // here, where SQL Server sends each column's declared length.
                    case SqlType.VarBinary: m_Writer.Write((byte)0xA5); m_Writer.Write((ushort)8000); break;
                    case SqlType.NVarChar:
                    case SqlType.NVarCharMax:
                        m_Writer.Write((byte)0xE7);
                        m_Writer.Write((ushort)(type == SqlType.NVarChar ? 8000 : 0xFFFF));
                        Bytes(collation);
                        break;
                    default: Bytes(new byte[] { 0x26, (byte)IntSize(type) }); break;
                }
                Bytes(BVarchar(result.Names[i]));
            }
        }

        static int IntSize(SqlType type)
        {
            return type == SqlType.TinyInt ? 1 : type == SqlType.SmallInt ? 2 : type == SqlType.Int ? 4 : 8;
        }

        public void Row(SqlType[] types, object[] row)
        {
            m_Writer.Write((byte)0xD1);
            for (int i = 0; i < types.Length; i++)
            {
                object value = row[i];
                switch (types[i])
                {
                    case SqlType.NVarChar:
                    case SqlType.VarBinary:
                        byte[] data = value == null ? null : value as byte[] ?? Encoding.Unicode.GetBytes((string)value);
                        m_Writer.Write((ushort)(data == null ? 0xFFFF : data.Length));
                        if (data != null)
                            m_Writer.Write(data);
                        break;
                    case SqlType.NVarCharMax:
                        if (value == null)
                        {
                            m_Writer.Write(ulong.MaxValue);
                            break;
                        }
                        byte[] text = Encoding.Unicode.GetBytes((string)value);
                        m_Writer.Write((long)text.Length);
                        if (text.Length > 0)
                        {
                            m_Writer.Write(text.Length);
                            m_Writer.Write(text);
                        }
                        m_Writer.Write(0);
                        break;
                    default:
                        FixedValue(types[i], value);
                        break;
                }
            }
        }

        void FixedValue(SqlType type, object value)
        {
            if (value == null)
            {
                m_Writer.Write((byte)0);
                return;
            }
            switch (type)
            {
                case SqlType.Bit:
                    m_Writer.Write((byte)1);
                    m_Writer.Write((bool)value);
                    break;
                case SqlType.Float:
                    m_Writer.Write((byte)8);
                    m_Writer.Write((double)value);
                    break;
                case SqlType.DateTime:
                    DateTime time = (DateTime)value;
                    int days = (int)(time.Date - SqlEpoch).TotalDays;
                    long ticks = (long)Math.Round(time.TimeOfDay.TotalMilliseconds * 0.3);
                    m_Writer.Write((byte)8);
                    m_Writer.Write(ticks == 300L * 86400 ? days + 1 : days);
                    m_Writer.Write((uint)(ticks == 300L * 86400 ? 0 : ticks));
                    break;
                default:
                    int size = IntSize(type);
                    m_Writer.Write((byte)size);
                    m_Writer.Write(BitConverter.GetBytes((long)value), 0, size);
                    break;
            }
        }
    }

    /// <summary>The procedure and parameters of an RPC request.</summary>
    class ParameterReader
    {
        readonly byte[] m_Data;
        int m_Pos;
        public readonly int ProcId = -1;
        public readonly string ProcName;

        public ParameterReader(byte[] data, int start)
        {
            m_Data = data;
            m_Pos = start;
            ushort length = UShort();
            if (length == 0xFFFF)
                ProcId = UShort();
            else
                ProcName = Text(length * 2, true);
            m_Pos += 2;     // option flags
        }

        public List<KeyValuePair<string, object>> ReadAll()
        {
            List<KeyValuePair<string, object>> values = new List<KeyValuePair<string, object>>();
            while (m_Pos < m_Data.Length)
            {
                string name = Text(m_Data[m_Pos++] * 2, true);
                m_Pos++;    // status flags
                values.Add(new KeyValuePair<string, object>(name, Value()));
            }
            return values;
        }

        ushort UShort()
        {
            m_Pos += 2;
            return BitConverter.ToUInt16(m_Data, m_Pos - 2);
        }

        int Int()
        {
            m_Pos += 4;
            return BitConverter.ToInt32(m_Data, m_Pos - 4);
        }

        string Text(int bytes, bool unicode)
        {
            m_Pos += bytes;
            return (unicode ? Encoding.Unicode : Encoding.GetEncoding(1252)).GetString(m_Data, m_Pos - bytes, bytes);
        }

        byte[] Raw(int bytes)
        {
            byte[] raw = new byte[bytes];
            Buffer.BlockCopy(m_Data, m_Pos, raw, 0, bytes);
            m_Pos += bytes;
            return raw;
        }

        object Value()
        {
            byte type = m_Data[m_Pos++];
            switch (type)
            {
                case 0x26:  // INTN
                case 0x68:  // BITN
                case 0x6D:  // FLTN
                case 0x6F:  // DATETIMN
                    m_Pos++;
                    int length = m_Data[m_Pos++];
                    if (length == 0)
                        return null;
                    byte[] v = Raw(length);
                    if (type == 0x68)
                        return v[0] != 0;
                    if (type == 0x6D)
                        return length == 4 ? BitConverter.ToSingle(v, 0) : BitConverter.ToDouble(v, 0);
                    if (type == 0x6F)
                        return length == 4
                            ? new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(v, 0)).AddMinutes(BitConverter.ToUInt16(v, 2))
                            : new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(v, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(v, 4) / 0.3));
                    return length == 1 ? v[0] : length == 2 ? BitConverter.ToInt16(v, 0) : length == 4 ? BitConverter.ToInt32(v, 0) : (object)BitConverter.ToInt64(v, 0);
                case 0xE7:  // NVARCHAR
                case 0xEF:  // NCHAR
                case 0xA7:  // VARCHAR
                case 0xAF:  // CHAR
                case 0xA5:  // VARBINARY
                case 0xAD:  // BINARY
                    bool binary = type == 0xA5 || type == 0xAD;
                    ushort max = UShort();
                    if (!binary)
                        m_Pos += 5;     // collation
                    byte[] bytes = max == 0xFFFF ? Plp() : Short();
                    if (bytes == null || binary)
                        return bytes;
                    return (type == 0xE7 || type == 0xEF ? Encoding.Unicode : Encoding.GetEncoding(1252)).GetString(bytes);
                case 0x63:  // NTEXT
                case 0x23:  // TEXT
                    m_Pos += 4 + 5;
                    int size = Int();
                    return size < 0 ? null : Text(size, type == 0x63);
                default:
                    // Parameters of any other TDS type, such as decimal, uniqueidentifier or the
                    // newer date and time types, are refused here, while SQL Server accepts them.
                    throw new NotSupportedException("Parameter type 0x" + type.ToString("X2") + " is not supported.");
            }
        }

        byte[] Short()
        {
            ushort length = UShort();
            return length == 0xFFFF ? null : Raw(length);
        }

        byte[] Plp()
        {
            m_Pos += 8;
            if (BitConverter.ToUInt64(m_Data, m_Pos - 8) == ulong.MaxValue)
                return null;
            MemoryStream value = new MemoryStream();
            for (int chunk; (chunk = Int()) > 0; )
                value.Write(Raw(chunk), 0, chunk);
            return value.ToArray();
        }
    }
}
