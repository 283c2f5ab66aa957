/*
 * A test helper that takes one CAN device on bus and queues every frame and chip state the device
 * reports. The assembly attribute makes all tests in this assembly run one at a time.
 */
using System;
using System.Collections.Concurrent;
using CANLib;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Drivers.Tests
{
    /// <summary>
    /// One device taken on bus the way the program does (open, on bus, listen), with the frames
    /// its CanMessageEvent raises copied into a queue.
    /// </summary>
    sealed class Channel : IDisposable
    {
        public readonly IDevice Device;
        public readonly BlockingCollection<CanMessageData> Frames = new BlockingCollection<CanMessageData>();
        public readonly BlockingCollection<ChipInfo> States = new BlockingCollection<ChipInfo>();

        /// <summary>
        /// Both handlers are attached before OpenChannel, so any frame or state change raised once
        /// listening starts lands in the queues.
        /// </summary>
        public Channel(IDevice device, int softwareChannel, uint bitrate = 500000)
        {
            Device = device;
            device.SoftwareChannel = softwareChannel;
            device.Bitrate = bitrate;
            device.isActive = true;
            device.CanMessageEvent += m => Frames.Add(new CanMessageData(m));
            device.onCANChipStateChange += s => States.Add(s);
            device.OpenChannel();
            device.GoOnBus();
            device.StartListening();
        }

        /// <summary>
        /// Frames of the other direction are dropped until one matches txrx; each wait is capped at
        /// 5000 ms, and a wait that times out fails the test.
        /// </summary>
        public CanMessageData Next(string txrx)
        {
            CanMessageData m;
            do
                Assert.True(Frames.TryTake(out m, 5000), "no " + txrx + " frame on " + Device.Name);
            while (m.TXRX != txrx);
            return m;
        }

        public void Dispose()
        {
            // Teardown runs the constructor's steps in reverse and asserts the device is off bus
            // before Close.
            Device.StopListening();
            Device.GoOffBus();
            Assert.False(Device.isOnBus);
            Device.Close();
        }
    }
}
