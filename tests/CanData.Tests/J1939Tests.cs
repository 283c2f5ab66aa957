/*
 * Feeds raw frames into the J1939 protocol engine and checks multi-packet transfers, both
 * broadcast and connection mode. Each must come out as one internal message carrying the full
 * payload, the sender's address and the channel. Reassemble activates the engine, pushes the
 * frames, waits for the internal-message event and deactivates the engine in a finally block.
 * Another test reactivates the engine while its worker still drains and checks that deliveries
 * stay on one thread. The last test checks the text breakdown of 29-bit identifiers and the SPN
 * name lookup.
 */
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using CANLib;
using J1939;
using Xunit;

namespace CanData.Tests
{
    public class J1939Tests
    {
        /// <summary>
        /// The payload holds bytes 1..20, so each packet's slice can be recognised in the
        /// reassembled data.
        /// </summary>
        static readonly byte[] Payload = Enumerable.Range(1, 20).Select(i => (byte)i).ToArray();

        static CanMessageData Frame(uint id, params byte[] data)
        {
            var frame = new CanMessageData { CanId_32bit = id, Dlc = 8, TXRX = "rx", SoftwareChannel = 1 };
            data.CopyTo(frame.CanData, 0);
            return frame;
        }

        // Data transfer packets 1..3 carrying Payload (20 bytes) from source 0x10.
        static IEnumerable<CanMessageData> DataPackets(uint id)
        {
            for (int seq = 1; seq <= 3; seq++)
            {
                byte[] data = new byte[8];
                data[0] = (byte)seq;
                // Each packet carries seven data bytes after its sequence number. Packet 3 holds
                // only payload bytes 15..20 (six bytes), so data[7] stays zero.
                for (int i = 0; i < 7 && (seq - 1) * 7 + i < Payload.Length; i++)
                    data[i + 1] = Payload[(seq - 1) * 7 + i];
                yield return Frame(id, data);
            }
        }

        static CanMessageData Reassemble(IEnumerable<CanMessageData> frames)
        {
            var engine = new J1939ProtocolEngine();
            var received = new List<CanMessageData>();
            var done = new ManualResetEvent(false);
            engine.NewExternalCanMessageEvent += m => { };
            // Reassembled messages arrive on the internal event, possibly on another thread, so
            // the list is locked.
            engine.NewInternalCanMessageEvent += m => { lock (received) received.Add(m); done.Set(); };
            engine.Activate("test");
            try
            {
                foreach (CanMessageData frame in frames)
                    engine.ProcessNewCanFrame(frame);
                Assert.True(done.WaitOne(5000), "no reassembled message");
                // The extra wait lets a duplicate delivery arrive, so that Assert.Single also
                // catches a transfer reported twice.
                Thread.Sleep(100);
                lock (received)
                    return Assert.Single(received);
            }
            finally
            {
                engine.DeActivate();
            }
        }

        [Fact]
        public void ReassemblesBroadcastTransfer()
        {
            // BAM from 0x10: 20 bytes, 3 packets, PGN 0xFECA.
            var frames = new List<CanMessageData> { Frame(0x18ECFF10, 0x20, 20, 0, 3, 0xFF, 0xCA, 0xFE, 0x00) };
            frames.AddRange(DataPackets(0x18EBFF10));

            CanMessageData message = Reassemble(frames);

            // The result id combines priority 6, PGN 0xFECA and sender 0x10. Dlc holds the full
            // 20-byte length, not 8.
            Assert.Equal(0x18FECA10u, message.CanId_32bit);
            Assert.Equal(20u, message.Dlc);
            Assert.Equal(Payload, message.CanData);
            Assert.True(message.IsInternal);
            Assert.Equal(1, message.SoftwareChannel);
        }

        [Fact]
        public void ReassemblesConnectionModeTransferOnAcknowledge()
        {
            // RTS from 0x10 to 0x20 for PGN 0xEF00, the data packets, then the receiver's
            // end-of-message acknowledgement back to 0x10.
            var frames = new List<CanMessageData> { Frame(0x18EC2010, 0x10, 20, 0, 3, 0xFF, 0x00, 0xEF, 0x00) };
            frames.AddRange(DataPackets(0x18EB2010));
            frames.Add(Frame(0x18EC1020, 0x13, 20, 0, 3, 0xFF, 0x00, 0xEF, 0x00));

            CanMessageData message = Reassemble(frames);

            // PGN 0xEF00 is destination specific, so the reassembled id carries receiver 0x20 in
            // the low byte: 0x18EF2010.
            Assert.Equal(0x18EF2010u, message.CanId_32bit);
            Assert.Equal(Payload, message.CanData);
        }

        [Fact]
        public void ActivatedAgainWhileDrainingKeepsTheOneWorker()
        {
            var engine = new J1939ProtocolEngine();
            var workers = new List<int>();
            var delivered = new AutoResetEvent(false);
            engine.NewExternalCanMessageEvent += m => { };
            // Records the delivering thread's id for every reassembled message.
            engine.NewInternalCanMessageEvent += m => { lock (workers) workers.Add(Thread.CurrentThread.ManagedThreadId); delivered.Set(); };
            void Broadcast(uint source)
            {
                // Each source address opens its own transfer, so the 32 broadcasts from 0x10 to
                // 0x2F cannot merge with each other.
                engine.ProcessNewCanFrame(Frame(0x18ECFF00 | source, 0x20, 20, 0, 3, 0xFF, 0xCA, 0xFE, 0x00));
                foreach (CanMessageData packet in DataPackets(0x18EBFF00 | source))
                    engine.ProcessNewCanFrame(packet);
                // The AutoResetEvent consumes each signal, so every call waits for its own
                // delivery.
                Assert.True(delivered.WaitOne(1000), "transfer from 0x" + source.ToString("X") + " not reassembled");
            }
            engine.Activate("test");
            Broadcast(0x0F);
            // A broadcast left open keeps the worker draining for a second after DeActivate.
            engine.ProcessNewCanFrame(Frame(0x18ECFF01, 0x20, 20, 0, 3, 0xFF, 0xCA, 0xFE, 0x00));
            // DeActivate is followed at once by Activate, while the transfer from 0x01 is still
            // open.
            engine.DeActivate();
            engine.Activate("test");
            try
            {
                for (uint source = 0x10; source < 0x30; source++)
                    Broadcast(source);
                lock (workers)
                    Assert.Single(workers.Distinct());
            }
            finally
            {
                engine.DeActivate();
            }
        }

        [Fact]
        public void InterpretsPgnAndNamesSpn()
        {
            J1939Interpretation interpretation = J1939Interpretation.GetInstance();

            // In 0x0CF00400 the PF byte is 0xF0, which makes it PDU2, so the PS byte 0x04 joins
            // the PGN. Fields print in hex without a prefix.
            Assert.Equal("PGN: f004 Src: 0 Prio: 3 DP: 0 PDU form: f0 PDU spec: 4",
                         interpretation.GetInterpretation(new CanMessageData { CanId_32bit = 0x0CF00400 }));
            // PF 0xEA is below 0xF0, so PS 0x23 is a destination address and the PGN reads ea00.
            Assert.Equal("PGN: ea00 Src: 10 Prio: 6 DP: 0 PDU form: ea PDU spec: 23",
                         interpretation.GetInterpretation(new CanMessageData { CanId_32bit = 0x18EA2310 }));
            Assert.Equal("Engine Speed", interpretation.getSpnName(190));
            // An SPN with no entry yields "<n/a>" and does not throw.
            Assert.Equal("<n/a>", interpretation.getSpnName(9999));
        }
    }
}
