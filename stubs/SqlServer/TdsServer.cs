// Stand-in for SQL Server, which isn't on this machine: listens on 127.0.0.1 and speaks the part of
// the TDS protocol (7.4) that SqlConnection uses here: pre-login (no encryption), login (any user,
// no password check), SQL batches, sp_executesql with parameters, transactions, attention, and
// errors as ERROR tokens. Each session runs its statements on its own connection to one SQLite file.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SqlServerStandIn
{
    public class TdsServer
    {
        readonly TcpListener m_Listener;
        readonly string m_DatabaseFile;
        readonly List<TcpClient> m_Clients = new List<TcpClient>();

        /// <summary>A server on 127.0.0.1:port (0: a free port) over the SQLite file, created from the schema when missing.</summary>
        public TdsServer(string databaseFile, int port)
        {
            m_DatabaseFile = databaseFile;
            SqliteDatabase.Create(databaseFile);
            m_Listener = new TcpListener(IPAddress.Loopback, port);
        }

        public int Port
        {
            get { return ((IPEndPoint)m_Listener.LocalEndpoint).Port; }
        }

        public void Start()
        {
            m_Listener.Start();
            new Thread(Accept) { IsBackground = true }.Start();
        }

        /// <summary>Stops listening and ends every session.</summary>
        public void Stop()
        {
            m_Listener.Stop();
            lock (m_Clients)
                foreach (TcpClient client in m_Clients)
                    client.Close();
        }

        void Accept()
        {
            try
            {
                while (true)
                {
                    TcpClient client = m_Listener.AcceptTcpClient();
                    lock (m_Clients)
                        m_Clients.Add(client);
                    new Thread(() => new TdsSession(client, m_DatabaseFile).Run()) { IsBackground = true }.Start();
                }
            }
            catch (SocketException)
            {
            }
            catch (ObjectDisposedException)
            {
            }
        }
    }

    class TdsSession
    {
        const int PacketSize = 4096;
        const byte Batch = 0x01, Rpc = 0x03, Attention = 0x06, Login = 0x10, TransactionManager = 0x0E, PreLogin = 0x12;
        const ushort DoneMore = 0x01, DoneError = 0x02, DoneCount = 0x10, DoneAttention = 0x20;
        static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };

        readonly TcpClient m_Client;
        readonly NetworkStream m_Stream;
        readonly string m_DatabaseFile;
        SqliteDatabase m_Database;
        long m_Transaction;

        public TdsSession(TcpClient client, string databaseFile)
        {
            m_Client = client;
            m_Stream = client.GetStream();
            m_DatabaseFile = databaseFile;
        }

        public void Run()
        {
            try
            {
                m_Database = new SqliteDatabase(m_DatabaseFile);
                byte type;
                byte[] message;
                while ((message = ReadMessage(out type)) != null)
                {
                    TokenWriter reply = new TokenWriter();
                    try
                    {
                        if (type == PreLogin)
                            PreLoginReply(reply);
                        else if (type == Login)
                            LoginReply(reply, message);
                        else if (type == Batch)
                            BatchReply(reply, message);
                        else if (type == Rpc)
                            RpcReply(reply, message);
                        else if (type == TransactionManager)
                            TransactionReply(reply, message);
                        else if (type == Attention)
                            reply.Done(0xFD, DoneAttention, 0, 0);
                    }
                    catch (NotSupportedException e)
                    {
                        reply = new TokenWriter();
                        reply.Error(50000, e.Message);
                        reply.Done(0xFD, DoneError, 0, 0);
                    }
                    Send(reply.ToArray());
                }
            }
            catch (IOException)
            {
            }
            catch (ObjectDisposedException)
            {
            }
            finally
            {
                if (m_Database != null)
                    m_Database.Dispose();
                m_Client.Close();
            }
        }

        byte[] ReadMessage(out byte type)
        {
            MemoryStream message = new MemoryStream();
            byte[] header = new byte[8];
            do
            {
                if (!ReadFull(header))
                {
                    type = 0;
                    return null;
                }
                type = header[0];
                byte[] body = new byte[((header[2] << 8) | header[3]) - 8];
                if (!ReadFull(body))
                    return null;
                message.Write(body, 0, body.Length);
            }
            while ((header[1] & 0x01) == 0);
            return message.ToArray();
        }

        bool ReadFull(byte[] buffer)
        {
            for (int got = 0, n; got < buffer.Length; got += n)
                if ((n = m_Stream.Read(buffer, got, buffer.Length - got)) == 0)
                    return false;
            return true;
        }

        /// <summary>Sends a reply as tabular-result packets of at most PacketSize bytes.</summary>
        void Send(byte[] payload)
        {
            int offset = 0;
            byte packetId = 1;
            do
            {
                int length = Math.Min(PacketSize - 8, payload.Length - offset);
                bool last = offset + length == payload.Length;
                byte[] packet = new byte[length + 8];
                packet[0] = 0x04;
                packet[1] = (byte)(last ? 0x01 : 0x00);
                packet[2] = (byte)((length + 8) >> 8);
                packet[3] = (byte)(length + 8);
                // The header's session id bytes stay zero here, while SQL Server puts the
                // session's id there.
                packet[6] = packetId++;
                Buffer.BlockCopy(payload, offset, packet, 8, length);
                m_Stream.Write(packet, 0, packet.Length);
                offset += length;
            }
            while (offset < payload.Length);
        }

        static void PreLoginReply(TokenWriter reply)
        {
            // Options VERSION, ENCRYPTION (not supported), INSTOPT, MARS (off), then their data.
            byte[] options = { 0x00, 0, 21, 0, 6, 0x01, 0, 27, 0, 1, 0x02, 0, 28, 0, 1, 0x04, 0, 29, 0, 1, 0xFF };
            reply.Bytes(options);
            reply.Bytes(new byte[] { 10, 50, 0x06, 0x40, 0, 0, 0x02, 0x00, 0x00 });
        }

        static void LoginReply(TokenWriter reply, byte[] login)
        {
            int offset = BitConverter.ToUInt16(login, 68), length = BitConverter.ToUInt16(login, 70);
            // The database named at login is accepted without checking that it exists, and every
            // name runs on the same SQLite file, while SQL Server refuses an unknown database and
            // keeps databases apart.
            string database = length > 0 ? Encoding.Unicode.GetString(login, offset, length * 2) : "master";
            reply.EnvChange(1, TokenWriter.BVarchar(database), TokenWriter.BVarchar("master"));
            reply.EnvChange(7, TokenWriter.BVarbyte(Collation), TokenWriter.BVarbyte(new byte[0]));
            // The packet size is fixed at 4096 whatever the login asks for, while SQL Server
            // answers with the size the client requested.
            reply.EnvChange(4, TokenWriter.BVarchar(PacketSize.ToString()), TokenWriter.BVarchar(PacketSize.ToString()));
            TokenWriter ack = new TokenWriter();
            ack.Bytes(new byte[] { 0x01, 0x74, 0x00, 0x00, 0x04 });
            ack.Bytes(TokenWriter.BVarchar("Microsoft SQL Server"));
            ack.Bytes(new byte[] { 10, 50, 0x06, 0x40 });
            reply.Token(0xAD, ack.ToArray());
            reply.Done(0xFD, 0, 0, 0);
        }

        void BatchReply(TokenWriter reply, byte[] message)
        {
            int start = BitConverter.ToInt32(message, 0);
            bool ok = Run(reply, Encoding.Unicode.GetString(message, start, message.Length - start), null, 0xFD);
            reply.Done(0xFD, ok ? (ushort)0 : DoneError, 0, 0);
        }

        /// <summary>sp_executesql: the statement, its parameter list, then the parameters by name.</summary>
        void RpcReply(TokenWriter reply, byte[] message)
        {
            ParameterReader parameters = new ParameterReader(message, BitConverter.ToInt32(message, 0));
            bool ok;
            if (parameters.ProcId == 10 || string.Equals(parameters.ProcName, "sp_executesql", StringComparison.OrdinalIgnoreCase))
            {
                List<KeyValuePair<string, object>> values = parameters.ReadAll();
                Dictionary<string, object> named = new Dictionary<string, object>();
                for (int i = 2; i < values.Count; i++)
                    named[values[i].Key] = values[i].Value;
                ok = Run(reply, (string)values[0].Value, named, 0xFF);
            }
            else
            {
                // Any procedure other than sp_executesql gets error 2812 here, while SQL Server
                // runs the stored and system procedures it has.
                reply.Error(2812, "Could not find stored procedure '" + parameters.ProcName + "'.");
                ok = false;
            }
            reply.Token(0x79, BitConverter.GetBytes(ok ? 0 : -6));
            reply.Done(0xFE, ok ? (ushort)0 : DoneError, 0, 0);
        }

        /// <summary>Begin (5), commit (7) and rollback (8) of the session's transaction.</summary>
        void TransactionReply(TokenWriter reply, byte[] message)
        {
            int start = BitConverter.ToInt32(message, 0);
            ushort request = BitConverter.ToUInt16(message, start);
            byte[] id = BitConverter.GetBytes(m_Transaction);
            byte[] none = TokenWriter.BVarbyte(new byte[0]);
            if (request == 5)
            {
                id = BitConverter.GetBytes(++m_Transaction);
                if (Run(reply, "BEGIN TRANSACTION", null, 0xFD))
                    reply.EnvChange(8, TokenWriter.BVarbyte(id), none);
            }
            else if ((request == 7 || request == 8) && Run(reply, request == 7 ? "COMMIT" : "ROLLBACK", null, 0xFD))
            {
                reply.EnvChange((byte)(request == 7 ? 9 : 10), none, TokenWriter.BVarbyte(id));
            }
            reply.Done(0xFD, 0, 0, 0);
        }

        /// <summary>Runs a batch into the reply; an error ends it with an ERROR token.</summary>
        bool Run(TokenWriter reply, string batch, Dictionary<string, object> parameters, byte done)
        {
            try
            {
                foreach (Result result in m_Database.Execute(batch, parameters))
                {
                    if (result.Types == null)
                    {
                        reply.Done(done, (ushort)(DoneMore | (result.RecordsAffected >= 0 ? DoneCount : 0)), 0, Math.Max(result.RecordsAffected, 0));
                        continue;
                    }
                    reply.ColMetadata(result, Collation);
                    foreach (object[] row in result.Rows)
                        reply.Row(result.Types, row);
                    reply.Done(done, DoneMore | DoneCount, 0xC1, result.Rows.Count);
                }
                return true;
            }
            catch (Exception e)
            {
                // Every failure, including SQLite's own errors, is reported as number 50000 with
                // the SQLite message, so SqlException.Number does not match the numbers SQL Server
                // gives for the same error.
                reply.Error(50000, e.Message);
                return false;
            }
        }
    }
}
