/*
 * Round-trips CAN frames through the trace logger and the log-file playback device. WriteLog opens
 * a file through the CML wrapper, writes a comment and the Frames set with FileLogger, and checks
 * the comment is in the file; Play subscribes to the device's message and off-bus events, starts
 * it and collects the frames until a count is reached or the bus goes off. The tests compare
 * played frames field by field with the written ones for ASC and CSV, loop replay on a chosen
 * channel, real-time gaps and an unparsable line. Each instance works in its own temporary
 * directory, deleted with its contents on Dispose.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using CANLib;
using ConfXMLFileDef;
using DBCMessageLogger;
using LoadLogFileCANLib;
using Xunit;
using CML = LogWrapper.LogWrapper;

namespace LogFiles.Tests
{
    public class LogPlaybackTests : IDisposable
    {
        /// <summary>
        /// A GUID in the name keeps test instances from sharing files.
        /// </summary>
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "logfiles-" + Guid.NewGuid().ToString("N"));

        public LogPlaybackTests()
        {
            Directory.CreateDirectory(_dir);
        }

        public void Dispose()
        {
            Directory.Delete(_dir, true);
        }

        /// <summary>
        /// Dlc is set to the byte count, so the 12-byte frame gets Dlc 12.
        /// </summary>
        private static CanMessageData Frame(double time, int channel, uint id, bool extended, bool tx, params byte[] data)
        {
            CanMessageData msg = new CanMessageData();
            msg.CanId_29bit = id;
            msg.isExtended = extended;
            msg.Time = time;
            msg.SoftwareChannel = channel;
            msg.IsTx = tx;
            msg.Dlc = (uint)data.Length;
            data.CopyTo(msg.CanData, 0);
            return msg;
        }

        // A handful of frames: standard and extended, Rx and Tx, a remote frame, a CAN FD frame
        // with bit rate switch and an error frame.
        private static List<CanMessageData> Frames()
        {
            // Remote frame on channel 2 without data bytes.
            CanMessageData rtr = Frame(0.0125, 2, 0x7FF, false, false);
            rtr.isRemoteFrame = true;
            CanMessageData fd = Frame(0.5, 1, 0x18FF00AA, true, false, 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11);
            fd.isFDChannel = fd.isFDFormatIndicator = fd.isBitRateSwitch = true;
            CanMessageData error = Frame(0.75, 1, 0, false, false);
            error.isErrorFrame = true;
            return new List<CanMessageData> {
                Frame(0.001, 1, 0x123, false, false, 0x11, 0x22, 0x33, 0x44, 0x55, 0x66, 0x77, 0x88),
                Frame(0.010, 1, 0x1ABCDEF0, true, true, 0xDE, 0xAD),
                rtr, fd, error,
                Frame(1.25, 2, 0x0, false, false),
            };
        }

        private static char[] Name(string path)
        {
            // The path is passed as a NUL-terminated char array.
            return (path + "\0").ToCharArray();
        }

        // Writes the frames and a comment through the program's trace logger, opened as the
        // Logging menu opens it.
        private string WriteLog(string extension, int format)
        {
            string path = Path.Combine(_dir, "trace" + extension);
            // A negative handle means the open failed.
            int handle = CML.CML_OpenFile(Name(path), format, CML.CML_MODE_WRITE);
            Assert.True(handle >= 0, "open for writing: " + handle);
            // The settings carry the open handle, so the logger writes into this file.
            LoggingSettings settings = new LoggingSettings(_dir);
            settings.Handle = handle;
            FileLogger logger = new FileLogger();
            // 32 characters: without its terminating NUL the comment picks up trailing bytes.
            logger.LogComment("// Id: 123 Msg Name: EngineSpeed", settings);
            foreach (CanMessageData m in Frames())
            {
                logger.LogMessage(m, settings);
            }
            // The file is read only after CML_CloseFile returns 0.
            Assert.Equal(0, CML.CML_CloseFile(handle));
            Assert.Contains("// Id: 123 Msg Name: EngineSpeed", File.ReadAllLines(path));
            return path;
        }

        private static void AssertSameFrame(CanMessageData expected, CanMessageData actual, int channel)
        {
            Assert.Equal(expected.Time, actual.Time, 6);
            Assert.Equal(channel, actual.SoftwareChannel);
            Assert.Equal(expected.CanId_32bit, actual.CanId_32bit);
            // A frame replayed on another channel than it was logged on is expected as Tx: 0x123,
            // logged Rx on channel 1 and replayed on 3, must come back with IsTx true.
            Assert.Equal(expected.IsTx || channel != expected.SoftwareChannel, actual.IsTx);
            Assert.Equal(expected.isRemoteFrame, actual.isRemoteFrame);
            Assert.Equal(expected.isErrorFrame, actual.isErrorFrame);
            Assert.Equal(expected.isFDChannel, actual.isFDChannel);
            Assert.Equal(expected.isFDFormatIndicator, actual.isFDFormatIndicator);
            Assert.Equal(expected.isBitRateSwitch, actual.isBitRateSwitch);
            Assert.Equal(expected.Dlc, actual.Dlc);
            // Only the first Dlc data bytes are compared.
            for (int i = 0; i < expected.Dlc; i++)
            {
                Assert.Equal(expected.CanData[i], actual.CanData[i]);
            }
        }

        // Plays the file through the device until stopAfter frames came or it went off the bus.
        private static List<CanMessageData> Play(LoadLogFileDevice device, int stopAfter)
        {
            List<CanMessageData> received = new List<CanMessageData>();
            ManualResetEvent done = new ManualResetEvent(false);
            device.CanMessageEvent += msg =>
            {
                // The list is locked because the test thread reads it after the wait.
                lock (received)
                {
                    received.Add(new CanMessageData(msg));
                    // A stopAfter of -1 never equals the count, so those runs end only on the
                    // off-bus event.
                    if (received.Count == stopAfter)
                    {
                        done.Set();
                    }
                }
            };
            device.forceCANtraceToGoOffBusHandle += () => done.Set();
            device.StartListening();
            // The test gives up after 10 seconds.
            Assert.True(done.WaitOne(10000), "playback did not finish");
            device.StopListening();
            lock (received)
            {
                return new List<CanMessageData>(received);
            }
        }

        [Theory]
        [InlineData(".asc", CML.CML_FORMAT_ASC)]
        [InlineData(".csv", CML.CML_FORMAT_CSV)]
        public void PlayerPlaysBackWrittenLogFrameForFrame(string extension, int format)
        {
            LoadLogFileDevice device = new LoadLogFileDevice("Play log file");
            device.LogFileName = WriteLog(extension, format);
            // With -1, each frame is checked against its own logged channel.
            device.PlaybackChannel = -1;

            List<CanMessageData> played = Play(device, -1);

            List<CanMessageData> written = Frames();
            Assert.Equal(written.Count, played.Count);
            for (int i = 0; i < written.Count; i++)
            {
                AssertSameFrame(written[i], played[i], written[i].SoftwareChannel);
            }
            // A full run is expected to end at 100 percent.
            Assert.Equal(100, device.PlaybackProgress);
        }

        [Fact]
        public void LoopPlaybackOnChosenChannelStartsAgainFromFirstFrame()
        {
            LoadLogFileDevice device = new LoadLogFileDevice("Play log file");
            device.LogFileName = WriteLog(".asc", CML.CML_FORMAT_ASC);
            device.PlaybackChannel = 3;
            device.LoopPlayback = true;
            List<CanMessageData> written = Frames();

            // 2 x 6 + 1 = 13 frames: two full passes plus the first frame of a third, which proves
            // the loop restarts at the first frame.
            List<CanMessageData> played = Play(device, 2 * written.Count + 1);

            for (int i = 0; i < played.Count; i++)
            {
                // i % 6 maps each played frame back to its written one, and every frame is
                // expected on channel 3.
                AssertSameFrame(written[i % written.Count], played[i], 3);
                Assert.True(played[i].IsPlayback);
            }
        }

        [Fact]
        public void RealTimePlaybackKeepsTheLoggedGaps()
        {
            string path = Path.Combine(_dir, "gap.csv");
            int handle = CML.CML_OpenFile(Name(path), CML.CML_FORMAT_CSV, CML.CML_MODE_WRITE);
            // Two frames logged 0.6 s apart, with nothing between them.
            CML.CML_LogCanMessage(handle, 2.0, 1, 0x100, false, false, false, 0, new byte[0], false, false, false, false);
            CML.CML_LogCanMessage(handle, 2.6, 1, 0x101, false, false, false, 0, new byte[0], false, false, false, false);
            CML.CML_CloseFile(handle);
            LoadLogFileDevice device = new LoadLogFileDevice("Play log file");
            device.LogFileName = path;
            device.RealTimeLogPlayBack = true;
            List<int> ticks = new List<int>();
            // This second handler stamps each arrival in milliseconds.
            device.CanMessageEvent += msg => ticks.Add(Environment.TickCount);

            Play(device, -1);

            Assert.Equal(2, ticks.Count);
            // The logged gap is 600 ms; the range allows for timer jitter.
            Assert.InRange(ticks[1] - ticks[0], 550, 1500);
        }

        [Fact]
        public void PlayerSkipsALineThatDoesNotParseAndPlaysOn()
        {
            string path = Path.Combine(_dir, "bad.asc");
            // The middle line carries id 12G, which is not hex.
            File.WriteAllText(path, "date Mon Jan 01 10:00:00.000 am 2024\nbase hex  timestamps absolute\n" +
                "   0.100000 1  123             Rx   d 2 01 02\n   0.200000 1  12G             Rx   d 1 05\n" +
                "   0.300000 1  124             Rx   d 1 03\n");
            LoadLogFileDevice device = new LoadLogFileDevice("Play log file");
            device.LogFileName = path;
            device.PlaybackChannel = -1;

            List<CanMessageData> played = Play(device, -1);

            // Only the two good lines play, and their order is kept.
            Assert.Equal(new uint[] { 0x123, 0x124 }, played.ConvertAll(m => m.CanId_32bit).ToArray());
            // Data byte 03 comes from the third line, so the bad line did not shift it.
            Assert.Equal(3, played[1].CanData[0]);
            Assert.Equal(100, device.PlaybackProgress);
        }
    }
}
