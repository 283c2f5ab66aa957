using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using CANLib;
using J1939;
using KvaserCANLib;
using Xunit;

namespace Drivers.Tests
{
    /// <summary>
    /// Sending as the send grid does it: a SendCanMessage with its protocol engine, ticked by
    /// MMTimer, handing frames to IDevice.Send, on the Kvaser stand-in's virtual bus.
    /// </summary>
    public class SendTests
    {
        static List<IDevice> Devices()
        {
            Assert.True(KvaserDriver.Instance.InitializeBool());
            return KvaserDriver.Instance.getDeviceList();
        }

        static SendCanMessage Sender(IProtocolEngine engine, Channel from, uint id, byte[] data, int interval, int burst)
        {
            SendCanMessage s = new SendCanMessage(engine) { CanId_32bit = id, Dlc = (uint)data.Length, Intervall = interval, Burst = burst };
            s.CanData = data;
            s.SoftwareChannel = from.Device.SoftwareChannel;
            return s;
        }

        [Fact]
        public void CyclicSendGivesBurstPerInterval()
        {
            List<IDevice> d = Devices();
            using (Channel a = new Channel(d[0], 1), b = new Channel(d[1], 2))
            {
                SendCanMessage s = Sender(new NoneProtocolEngine(), a, 0x321, new byte[] { 1, 2 }, 20, 3);
                s.StartSend(x => { }, a.Device.Send);
                Thread.Sleep(300);
                s.StopSend();
                Thread.Sleep(50);

                // Frames of one tick share a time; ticks are 20 ms apart (times are in ms here).
                List<double> times = b.Frames.Where(m => m.CanId_29bit == 0x321).Select(m => m.Time).ToList();
                List<List<double>> ticks = new List<List<double>>();
                foreach (double t in times)
                {
                    if (ticks.Count == 0 || t - ticks.Last()[0] > 0.010)
                        ticks.Add(new List<double>());
                    ticks.Last().Add(t);
                }
                Assert.True(ticks.Count >= 8, ticks.Count + " ticks");
                Assert.All(ticks.Take(ticks.Count - 1), t => Assert.Equal(3, t.Count));
                double period = (ticks.Last()[0] - ticks[0][0]) / (ticks.Count - 1);
                Assert.InRange(period, 0.017, 0.030);
            }
        }

        static byte[] Payload()
        {
            return Enumerable.Range(1, 20).Select(i => (byte)i).ToArray();
        }

        /// <summary>
        /// An engine as the trace window wires it: fed every frame of its channel, with both
        /// events taken. Returns the reassembled messages.
        /// </summary>
        static BlockingCollection<CanMessageData> Watcher(Channel on)
        {
            BlockingCollection<CanMessageData> got = new BlockingCollection<CanMessageData>();
            J1939ProtocolEngine engine = new J1939ProtocolEngine();
            engine.NewInternalCanMessageEvent += m => got.Add(new CanMessageData(m));
            engine.NewExternalCanMessageEvent += on.Device.Send;
            on.Device.CanMessageEvent += engine.ProcessNewCanFrame;
            engine.Activate("watch");
            return got;
        }

        static void AssertReassembled(BlockingCollection<CanMessageData> got, uint id)
        {
            CanMessageData m;
            Assert.True(got.TryTake(out m, 5000), "nothing reassembled");
            Assert.Equal(id, m.CanId_32bit);
            Assert.Equal(20u, m.Dlc);
            Assert.Equal(Payload(), m.CanData);
        }

        [Fact]
        public void J1939Broadcast()
        {
            List<IDevice> d = Devices();
            using (Channel a = new Channel(d[0], 1), b = new Channel(d[1], 2))
            {
                BlockingCollection<CanMessageData> got = Watcher(b);
                Sender(new J1939ProtocolEngine(), a, 0x98FEF123, Payload(), 0, 1).StartSend(x => { }, a.Device.Send);
                AssertReassembled(got, 0x98FEF123);
            }
        }

        // 0x23 sends PGN 0xEF00 to 0x45 by RTS/CTS. The sending engine takes its channel's frames
        // but no reassembled messages, as the send grid wires it; 0x45 answers with a CTS for the
        // given number of packets at a time and the last packet with an end-of-message ack; a third
        // node watching the bus reassembles.
        [Theory]
        [InlineData(1)]
        [InlineData(3)]
        public void J1939ConnectionMode(int packetsPerCts)
        {
            List<IDevice> d = Devices();
            using (Channel a = new Channel(d[0], 1), watch = new Channel(d[1], 2), c = new Channel(d[2], 3))
            {
                c.Device.CanMessageEvent += m =>
                {
                    uint pf = (m.CanId_29bit >> 16) & 0xFF, da = (m.CanId_29bit >> 8) & 0xFF;
                    if (m.TXRX != "Rx" || da != 0x45 || (pf != 0xEC && pf != 0xEB))
                        return;
                    byte[] control = pf == 0xEC ? new byte[] { 17, (byte)packetsPerCts, 1, 0xFF, 0xFF }  // CTS from packet 1
                                   : m.CanData[0] == 3 ? new byte[] { 19, 20, 0, 3, 0xFF }              // end of message ack
                                   : m.CanData[0] % packetsPerCts == 0 ? new byte[] { 17, (byte)packetsPerCts, (byte)(m.CanData[0] + 1), 0xFF, 0xFF }
                                   : null;
                    if (control == null)
                        return;
                    CanMessageData reply = new CanMessageData { CanId_29bit = 0x18EC2345, isExtended = true, Dlc = 8, SoftwareChannel = 3 };
                    control.Concat(new byte[] { 0x00, 0xEF, 0x00 }).ToArray().CopyTo(reply.CanData, 0);
                    c.Device.Send(reply);
                };
                BlockingCollection<CanMessageData> got = Watcher(watch);
                J1939ProtocolEngine sender = new J1939ProtocolEngine();
                a.Device.CanMessageEvent += sender.ProcessNewCanFrame;
                Sender(sender, a, 0x98EF4523, Payload(), 0, 1).StartSend(x => { }, a.Device.Send);
                AssertReassembled(got, 0x98EF4523);
            }
        }
    }
}
