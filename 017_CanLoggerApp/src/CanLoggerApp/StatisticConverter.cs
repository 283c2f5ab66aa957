using System;
using CANLib;
using CanCommon;

namespace CanLoggerApp
{
    /// <summary>
    /// Turns a channel's bus statistics into the four internal statistics frames that the
    /// internal databases of DataBasesManager decode (ids 0xFFFFFFFC to 0xFFFFFFFF, Intel byte
    /// order), so the data and graph views can show them as signals.
    /// </summary>
    public class StatisticConverter
    {
        public const uint FirstStatisticId = 0xFFFFFFFC;

        /// <summary>
        /// messageIndex 0 gives the loads frame, 1 the standard frames, 2 the extended frames and
        /// 3 the error frames. The time is in seconds since tickCountOnBus.
        /// </summary>
        [CLSCompliant(false)]
        public CanMessageData ConvertStatsisticInfoToCanMessageData(CanBusStatisticInfo info, int messageIndex, int tickCountOnBus)
        {
            CanMessageData frame = new CanMessageData();
            frame.IsInternal = true;
            frame.SoftwareChannel = info.SoftwareChannel;
            frame.CanId_32bit = FirstStatisticId + (uint)messageIndex;
            frame.Dlc = 8;
            frame.Time = (Environment.TickCount - tickCountOnBus) / 1000.0;
            frame.TXRX = "Rx";
            switch (messageIndex)
            {
                case 0:
                    frame.CanData[0] = (byte)Math.Max(0, Math.Min(100, Math.Round(info.BusLoad)));
                    frame.CanData[1] = (byte)Math.Max(0, Math.Min(100, Math.Round(info.PeakLoad)));
                    break;
                case 1:
                    Pack(frame.CanData, info.StdDataFramesPerSecond, info.StdTotalFrames);
                    break;
                case 2:
                    Pack(frame.CanData, info.ExtDataFramesPerSecond, info.ExtDataTotalFrames);
                    break;
                default:
                    Pack(frame.CanData, info.ErrorMessagesTotal, info.ErrorFramesPerSec);
                    break;
            }
            return frame;
        }

        /// <summary>
        /// Low value in bytes 0-3, high value in bytes 4-7, each little-endian and capped at 32 bits.
        /// </summary>
        private static void Pack(byte[] data, ulong low, ulong high)
        {
            Array.Copy(BitConverter.GetBytes((uint)Math.Min(low, uint.MaxValue)), 0, data, 0, 4);
            Array.Copy(BitConverter.GetBytes((uint)Math.Min(high, uint.MaxValue)), 0, data, 4, 4);
        }
    }
}
