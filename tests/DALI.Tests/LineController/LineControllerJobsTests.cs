/*
 * Exercises the DaliSocket and Comms clients against LineControllerStub, which answers as a line
 * controller at its own address, and against one hand-written TCP listener. The tests cover DALI
 * sends and queries, a reply split across two TCP packets, a UDP group command changing the group
 * status that ReadGroups reports, and enhanced device reads and writes returning what was written.
 */
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using DALI.Tests.Support;
using DrameDex;
using RenleLio;
using Xunit;

namespace DALI.Tests
{
    /// <summary>The suite's own line controller clients against the stand-in (tests/run's namespace).</summary>
    public class LineControllerJobsTests
    {
        /// <summary>
        /// Loop 0 is set before Open; every exchange in these tests uses loop 0.
        /// </summary>
        static DaliSocket Open(LineControllerStub stub)
        {
            DaliSocket socket = new DaliSocket();
            socket.IPAddress = stub.Address;
            socket.Loop = 0;
            Assert.True(socket.Open());
            return socket;
        }

        [Fact]
        public void ADaliQueryThroughDaliSocketGetsTheGearsAnswer()
        {
            using (LineControllerStub stub = new LineControllerStub(devices: 2))
            {
                DaliSocket socket = Open(stub);
                byte[] reply;
                // The true flag sends 100 as a level; the query below reads that same 100 back
                // from the gear.
                Assert.Equal(1u, socket.DaliSend(DaliSocket.AT_BALLAST, 1, true, 100, out reply));
                Assert.Equal(0x50, reply[0]);                                   // done, no answer expected

                socket.DaliSend(DaliSocket.AT_BALLAST, 1, false, DaliSocket.CMD_QUERY_ACTUAL_LEVEL, out reply);
                Assert.Equal(new byte[] { 0x51, 100 }, new[] { reply[0], reply[1] });

                socket.DaliSend(DaliSocket.AT_BALLAST, 9, false, DaliSocket.CMD_QUERY_BALLAST, out reply);
                Assert.Equal(0x52, reply[0]);                                   // nobody at 9
                Assert.Equal("v2700 ROM v1.00", socket.SystemCmd_Version(1));
                socket.Close();
            }

            // A controller whose answer comes in two packets, 200 ms apart: the answer is read whole.
            TcpListener controller = new TcpListener(IPAddress.Parse("127.0.0.41"), 1001);
            controller.Start();
            Task answer = Task.Run(() =>
            {
                using (TcpClient client = controller.AcceptTcpClient())
                {
                    NetworkStream stream = client.GetStream();
                    // The request is read first, so the answer follows it.
                    stream.Read(new byte[64], 0, 64);
                    byte[] frame = Encoding.ASCII.GetBytes("$001130006000QZ\0" + "00*");
                    // The first write stops after 12 bytes, before the 'Z' the test looks for, so
                    // only a reader that waits for the second packet gets it.
                    stream.Write(frame, 0, 12);
                    Thread.Sleep(200);
                    stream.Write(frame, 12, frame.Length - 12);
                    // This read blocks until the client sends again or closes, holding the
                    // connection open until split.Close.
                    stream.Read(new byte[64], 0, 64);
                }
            });
            DaliSocket split = new DaliSocket();
            split.IPAddress = "127.0.0.41";
            split.Loop = 0;
            Assert.True(split.Open());
            byte[] whole;
            split.DaliSend(DaliSocket.AT_BALLAST, 1, false, DaliSocket.CMD_QUERY_ACTUAL_LEVEL, out whole);
            split.Close();
            controller.Stop();
            Assert.Equal(new byte[] { 0x51, (byte)'Z' }, new[] { whole[0], whole[1] });
            // Awaited last, so an exception in the listener task fails the test.
            answer.Wait();
        }

        [Fact]
        public void AGroupCommandChangesTheGroupStatusThatReadGroupsReturns()
        {
            using (LineControllerStub stub = new LineControllerStub())
            {
                DaliSocket socket = Open(stub);
                byte[] reply;
                // Puts device 1 into DALI group 2, so the group commands below reach it.
                socket.DaliSend(DaliSocket.AT_BALLAST, 1, false, DaliSocket.CMD_ADD_TO_GROUP2, out reply);

                using (UdpClient udp = new UdpClient())
                {
                    // group GA03 (DALI group 2 of loop A) off, as 003 sends it
                    byte[] off = Encoding.ASCII.GetBytes("$001015007003800000*");
                    // The command goes as a UDP packet to the stub's port 1235, the port the
                    // viewer broadcasts on. WaitFor returns true once the stub reports acting on
                    // it.
                    udp.Send(off, off.Length, new IPEndPoint(IPAddress.Parse(stub.Address), 1235));
                    Assert.True(stub.WaitFor("group 3 off"));
                }
                GroupInfo[] groups;
                // groups is indexed by DALI group, so element 2 is the group device 1 just joined.
                Assert.True(socket.ReadGroups(1, out groups));
                Assert.True(groups[2].Enabled);
                Assert.False(groups[2].IsOn);
                socket.DaliSend(DaliSocket.AT_BALLAST, 1, false, DaliSocket.CMD_QUERY_ACTUAL_LEVEL, out reply);
                Assert.Equal(0, reply[1]);

                // A DALI group command that turns the group on shows in ReadGroups just as the UDP
                // path did.
                socket.DaliSend(DaliSocket.AT_GROUP, 2, false, DaliSocket.CMD_RECALL_MAX, out reply);
                Assert.True(socket.ReadGroups(1, out groups));
                Assert.True(groups[2].IsOn);
                socket.Close();
            }
        }

        [Fact]
        public void AnEnhancedDeviceReadReturnsWhatWasWritten()
        {
            // After address and loop arguments, --enhanced with switch,pe makes device 0 a switch
            // and device 1 a PE sensor, as the type queries confirm.
            using (LineControllerStub stub = new LineControllerStub("127.0.0.2", 1, 1, "--enhanced", "switch,pe"))
            {
                Comms comms = new Comms();
                Assert.True(comms.Connect(stub.Address));
                comms.DALILine = 0;
                byte[] reply;
                Assert.Equal(DeviceCode.DALI_CYVETIA_SWITCH, comms.QueryEnhancedDeviceType(0, true, out reply));
                Assert.Equal(DeviceCode.DALI_CYVETIA_PE, comms.QueryEnhancedDeviceType(1, true, out reply));
                Assert.Equal(10502u, comms.GetEnhancedSerialNumber(1));

                // The write goes to profile 2, item 3. The same item of profile 1 still reads 0,
                // so the write landed only where it was aimed.
                comms.SwitchActionWrite(0, true, 2, 3, 0x44);
                Assert.Equal(0x44, comms.SwitchActionRead(0, true, 2, 3));
                Assert.Equal(0, comms.SwitchActionRead(0, true, 1, 3));

                float lux;
                // The lux target is a float, so the round trip through the device is checked to
                // within one lux.
                comms.SensorPELuxTargetWrite(1, 2, 1000, 500f);
                comms.SensorPELuxTargeRead(1, 2, 1000, out lux);
                Assert.InRange(lux, 499f, 501f);
                comms.Disconnect();
            }
        }
    }
}
