// Stand-in for the DCBM DALI line controller, a network device that isn't on this machine. It
// answers the suite's programs on UDP 1235 (search, configuration, group and controller
// commands), prints what arrives on the trace port 1234, and serves TCP 1001 with a small
// simulated DALI line per loop. Start it, as root, inside the loopback-only network namespace:
//   mono LineController.exe --ip 127.0.0.2 --id 1 --devices 4
// Every datagram and frame it receives is printed, so a run can be read.
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace LineController
{
    public static class Program
    {
        public const int UdpPort = 1235;
        public const int TracePort = 1234;
        public const int TcpPort = 1001;

        public static int Main(string[] args)
        {
            Controller controller;
            try
            {
                controller = new Controller(args);
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                Console.WriteLine("usage: LineController.exe [--ip 127.0.0.2] [--id 1] [--devices 4] [--new 0]");
                Console.WriteLine("         [--enhanced switch,sensor] [--alarms 0] [--level 0] [--mac 00DC00000002]");
                return 2;
            }

            IPAddress own = controller.Address;
            Socket unicast = Bind(own, UdpPort);
            Socket broadcast = Bind(IPAddress.Broadcast, UdpPort);
            Listen(unicast, unicast, controller);
            Listen(broadcast, unicast, controller);
            Listen(Bind(own, TracePort), null, controller);
            Listen(Bind(IPAddress.Broadcast, TracePort), null, controller);

            TcpListener tcp = new TcpListener(own, TcpPort);
            tcp.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
            tcp.Start();
            Thread accept = new Thread(() =>
            {
                while (true)
                {
                    TcpClient client = tcp.AcceptTcpClient();
                    Thread t = new Thread(() => Serve(client, controller));
                    t.IsBackground = true;
                    t.Start();
                }
            });
            accept.IsBackground = true;
            accept.Start();

            Console.WriteLine("LineController {0} ID {1} listening on {0}:{2} and 255.255.255.255:{2}, trace {3}, TCP {4}",
                own, controller.ID, UdpPort, TracePort, TcpPort);
            Thread.Sleep(Timeout.Infinite);
            return 0;
        }

        static Socket Bind(IPAddress address, int port)
        {
            Socket s = new Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp);
            s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
            s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.Broadcast, true);
            s.Bind(new IPEndPoint(address, port));
            return s;
        }

        /// <summary>
        /// One TCP client: each frame from "$" to "*" gets one reply, written at once (the client
        /// reads it with one Read). NUL padding between frames is skipped.
        /// </summary>
        static void Serve(TcpClient client, Controller controller)
        {
            client.NoDelay = true;
            NetworkStream stream = client.GetStream();
            StringBuilder frame = null;
            byte[] buffer = new byte[1024];
            int n;
            try
            {
                while ((n = stream.Read(buffer, 0, buffer.Length)) > 0)
                {
                    for (int i = 0; i < n; i++)
                    {
                        char c = (char)buffer[i];
                        if (c == '$')
                            frame = new StringBuilder();
                        if (frame == null)
                            continue;
                        frame.Append(c);
                        if (c == '*')
                        {
                            byte[] reply = controller.HandleFrame(frame.ToString());
                            stream.Write(reply, 0, reply.Length);
                            frame = null;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                if (!(ex is IOException))
                    Console.WriteLine("TCP client dropped: " + ex.Message);
            }
            client.Close();
        }

        /// <summary>
        /// Receives datagrams on one socket; replies go out from the unicast socket, so they carry
        /// the controller's own address. A null replyFrom marks the trace port: print only.
        /// </summary>
        static void Listen(Socket socket, Socket replyFrom, Controller controller)
        {
            Thread t = new Thread(() =>
            {
                byte[] buffer = new byte[2048];
                while (true)
                {
                    EndPoint from = new IPEndPoint(IPAddress.Any, 0);
                    int n = socket.ReceiveFrom(buffer, ref from);
                    string msg = Encoding.ASCII.GetString(buffer, 0, n);
                    IPEndPoint sender = (IPEndPoint)from;
                    if (replyFrom == null)
                    {
                        Console.WriteLine("TRACE {0} {1}", sender, msg);
                        continue;
                    }
                    string reply = null;
                    try
                    {
                        reply = controller.HandleDatagram(msg, sender);
                    }
                    catch (Exception ex)        // a malformed datagram is printed, not fatal
                    {
                        Console.WriteLine("  not understood: " + ex.Message);
                    }
                    if (reply == null)
                        continue;
                    // A broadcast sent inside the loopback namespace arrives from 0.0.0.0: the
                    // answer is then broadcast too, which the program's listener on port 1235 gets.
                    IPAddress to = sender.Address.Equals(IPAddress.Any) ? IPAddress.Broadcast : sender.Address;
                    replyFrom.SendTo(Encoding.ASCII.GetBytes(reply), new IPEndPoint(to, UdpPort));
                    Console.WriteLine("UDP reply to {0}: {1}", to, reply);
                }
            });
            t.IsBackground = true;
            t.Start();
        }
    }
}
