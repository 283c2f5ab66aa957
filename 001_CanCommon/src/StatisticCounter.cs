namespace CanCommon
{
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Threading;
    using CANLib;

    /// <summary>
    /// Counts the frames of each software channel. Once a second it raises NewStatisticInfo for
    /// every channel it knows (one that was counted or given a bus speed), with the rates of the
    /// past interval, the totals and the bus load.
    /// </summary>
    public class StatisticCounter
    {
        private class ChannelCount
        {
            public readonly CanBusStatisticInfo Info = new CanBusStatisticInfo();
            public ulong Std, Ext, Can, CanFd, All;
            /// <summary>
            /// Seconds the counted frames kept the bus busy in this interval.
            /// </summary>
            public double BusTime;
        }

        private const int PublishIntervalMs = 1000;

        private readonly SortedDictionary<int, ChannelCount> _channels = new SortedDictionary<int, ChannelCount>();
        private readonly Stopwatch _interval = Stopwatch.StartNew();
        private readonly Timer _timer;

        public event EventHandler<CanBusStatisticInfo> NewStatisticInfo;

        public StatisticCounter()
        {
            _timer = new Timer(state => Publish(), null, PublishIntervalMs, PublishIntervalMs);
        }

        /// <summary>
        /// Counts one received or sent frame on its software channel.
        /// </summary>
        public void CountFrame(CanMessageData frame)
        {
            lock (_channels)
            {
                ChannelCount count = GetChannel(frame.SoftwareChannel);
                CanBusStatisticInfo info = count.Info;
                count.All++;
                info.AllTotalFrames++;
                if (frame.isErrorFrame)
                {
                    info.ErrorFramesPerSecondCalculating++;
                    info.ErrorMessagesTotal++;
                    return;
                }

                if (frame.isExtended)
                {
                    count.Ext++;
                    info.ExtDataTotalFrames++;
                }
                else
                {
                    count.Std++;
                    info.StdTotalFrames++;
                }

                if (frame.isFDFormatIndicator)
                {
                    count.CanFd++;
                    info.CanFdTotalFrames++;
                }
                else
                {
                    count.Can++;
                    info.CanTotalFrames++;
                }
                count.BusTime += FrameTime(frame, info);
            }
        }

        /// <summary>
        /// The bit rates the load of softwareChannel is computed from: busSpeed for classic frames
        /// and the arbitration phase, busSpeedFd for the data phase of CAN FD frames with bit rate
        /// switch.
        /// </summary>
        public void SetBusSpeed(int softwareChannel, uint busSpeed, uint busSpeedFd)
        {
            lock (_channels)
            {
                ChannelCount count = GetChannel(softwareChannel);
                count.Info.BusSpeed = busSpeed;
                count.Info.BusSpeedFd = busSpeedFd;
            }
        }

        /// <summary>
        /// Sets every channel's counts, rates and loads back to zero.
        /// </summary>
        public void Clear()
        {
            lock (_channels)
            {
                foreach (ChannelCount count in _channels.Values)
                {
                    count.Info.ClearAllStatisticValues();
                    count.Std = count.Ext = count.Can = count.CanFd = count.All = 0;
                    count.BusTime = 0;
                }
            }
        }

        private ChannelCount GetChannel(int softwareChannel)
        {
            ChannelCount count;
            if (!_channels.TryGetValue(softwareChannel, out count))
            {
                count = new ChannelCount();
                count.Info.SoftwareChannel = softwareChannel;
                _channels.Add(softwareChannel, count);
            }
            return count;
        }

        /// <summary>
        /// Bus time of a frame without stuff bits: a classic data frame is 47 bits (standard id) or
        /// 67 bits (extended id) plus 8 per data byte, a remote frame sends no data. A CAN FD frame
        /// sends 29 or 48 bits at busSpeed and its data, stuff count and CRC at busSpeedFd when the
        /// bit rate is switched. A channel without a bus speed gives NaN, which the load shows as 0.
        /// </summary>
        private static double FrameTime(CanMessageData frame, CanBusStatisticInfo info)
        {
            double busSpeed = info.BusSpeed;
            if (busSpeed == 0)
            {
                return double.NaN;
            }
            if (!frame.isFDFormatIndicator)
            {
                int bits = (frame.isExtended ? 67 : 47) + (frame.isRemoteFrame ? 0 : 8 * (int)Math.Min(frame.Dlc, 8));
                return bits / busSpeed;
            }

            int dataBits = 5 + 8 * (int)frame.Dlc + 4 + (frame.Dlc <= 16 ? 17 : 21) + 1;
            double dataSpeed = frame.isBitRateSwitch && info.BusSpeedFd > 0 ? info.BusSpeedFd : busSpeed;
            return (frame.isExtended ? 48 : 29) / busSpeed + dataBits / dataSpeed;
        }

        private void Publish()
        {
            List<CanBusStatisticInfo> published = new List<CanBusStatisticInfo>();
            lock (_channels)
            {
                double seconds = _interval.Elapsed.TotalSeconds;
                _interval.Restart();
                foreach (ChannelCount count in _channels.Values)
                {
                    CanBusStatisticInfo info = count.Info;
                    info.StdDataFramesPerSecond = PerSecond(count.Std, seconds);
                    info.ExtDataFramesPerSecond = PerSecond(count.Ext, seconds);
                    info.CanFramesPerSecond = PerSecond(count.Can, seconds);
                    info.CanFdFramesPerSecond = PerSecond(count.CanFd, seconds);
                    info.AllFramesPerSecond = PerSecond(count.All, seconds);
                    info.ErrorFramesPerSec = PerSecond(info.ErrorFramesPerSecondCalculating, seconds);
                    info.BusLoad = Math.Min(100.0, count.BusTime / seconds * 100.0);
                    info.PeakLoad = Math.Max(info.PeakLoad, info.BusLoad);

                    count.Std = count.Ext = count.Can = count.CanFd = count.All = 0;
                    count.BusTime = 0;
                    info.ErrorFramesPerSecondCalculating = 0;
                    published.Add(info);
                }
            }

            foreach (CanBusStatisticInfo info in published)
            {
                NewStatisticInfo?.Invoke(this, info);
            }
        }

        private static ulong PerSecond(ulong count, double seconds)
        {
            return (ulong)Math.Round(count / seconds);
        }
    }
}
