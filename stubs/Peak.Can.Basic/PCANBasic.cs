// Stand-in for PEAK-System's PCAN-Basic .NET interface (Peak.Can.Basic over PCANBasic.dll), with
// the members PeakCANLib uses: a loopback adapter whose channels PCAN_USBBUS1 and PCAN_USBBUS2
// share one virtual bus. A frame written on a channel is received by every other initialized
// channel; like the real adapter it does not come back on the channel that sent it.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace Peak.Can.Basic
{
    [Flags]
    public enum TPCANStatus : uint
    {
        PCAN_ERROR_OK = 0x00000,
        PCAN_ERROR_BUSOFF = 0x00010,
        PCAN_ERROR_QRCVEMPTY = 0x00020,
        PCAN_ERROR_NODRIVER = 0x00200,
        PCAN_ERROR_ILLHW = 0x01400,
        PCAN_ERROR_ILLCLIENT = 0x01C00,
        PCAN_ERROR_ILLPARAMTYPE = 0x04000,
        PCAN_ERROR_INITIALIZE = 0x4000000,
    }

    public enum TPCANBaudrate : ushort
    {
        PCAN_BAUD_1M = 0x0014,
        PCAN_BAUD_800K = 0x0016,
        PCAN_BAUD_500K = 0x001C,
        PCAN_BAUD_250K = 0x011C,
        PCAN_BAUD_125K = 0x031C,
        PCAN_BAUD_100K = 0x432F,
        PCAN_BAUD_83K = 0x4B14,
        PCAN_BAUD_50K = 0x472F,
        PCAN_BAUD_20K = 0x532F,
        PCAN_BAUD_10K = 0x672F,
        PCAN_BAUD_5K = 0x7F7F,
    }

    public enum TPCANParameter : byte
    {
        PCAN_RECEIVE_EVENT = 0x03,
        PCAN_LISTEN_ONLY = 0x08,
        PCAN_CHANNEL_CONDITION = 0x0D,
    }

    [Flags]
    public enum TPCANMessageType : byte
    {
        PCAN_MESSAGE_STANDARD = 0x00,
        PCAN_MESSAGE_RTR = 0x01,
        PCAN_MESSAGE_EXTENDED = 0x02,
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPCANMsg
    {
        public uint ID;
        [MarshalAs(UnmanagedType.U1)]
        public TPCANMessageType MSGTYPE;
        public byte LEN;
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 8)]
        public byte[] DATA;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct TPCANTimestamp
    {
        public uint millis;
        public ushort millis_overflow;
        public ushort micros;
    }

    public static class PCANBasic
    {
        public const byte PCAN_NONEBUS = 0x00;
        public const byte PCAN_USBBUS1 = 0x51;
        public const byte PCAN_USBBUS2 = 0x52;
        public const byte PCAN_USBBUS3 = 0x53;
        public const byte PCAN_USBBUS4 = 0x54;
        public const byte PCAN_USBBUS5 = 0x55;
        public const byte PCAN_USBBUS6 = 0x56;
        public const byte PCAN_USBBUS7 = 0x57;
        public const byte PCAN_USBBUS8 = 0x58;

        public const uint PCAN_PARAMETER_OFF = 0x00;
        public const uint PCAN_PARAMETER_ON = 0x01;
        public const uint PCAN_CHANNEL_UNAVAILABLE = 0x00;
        public const uint PCAN_CHANNEL_AVAILABLE = 0x01;

        private class Channel
        {
            public bool Initialized;
            public bool ListenOnly;
            public uint ReceiveEvent;
            public TPCANBaudrate Baudrate;
            public readonly Queue<KeyValuePair<TPCANMsg, long>> Received = new Queue<KeyValuePair<TPCANMsg, long>>();
        }

        /// <summary>
        /// Only PCAN_USBBUS1 and PCAN_USBBUS2 exist, and they live in this process's static state,
        /// so frames reach only channels initialized in this process. The real library reports the
        /// channels of the adapters attached. Any other handle gives PCAN_ERROR_ILLHW from
        /// Initialize here.
        /// </summary>
        private static readonly Dictionary<byte, Channel> bus = new Dictionary<byte, Channel>
        {
            { PCAN_USBBUS1, new Channel() },
            { PCAN_USBBUS2, new Channel() },
        };

        private static readonly Stopwatch clock = Stopwatch.StartNew();

        public static TPCANStatus Initialize(byte channel, TPCANBaudrate btr0btr1)
        {
            lock (bus)
            {
                Channel c;
                if (!bus.TryGetValue(channel, out c))
                    return TPCANStatus.PCAN_ERROR_ILLHW;
                if (c.Initialized)
                    return TPCANStatus.PCAN_ERROR_INITIALIZE;
                if (!Enum.IsDefined(typeof(TPCANBaudrate), btr0btr1))
                    return TPCANStatus.PCAN_ERROR_ILLPARAMTYPE;
                c.Initialized = true;
                // The baud rate is only checked against the enum and stored. No call compares it,
                // so two channels set to different rates still exchange frames, which they could
                // not do on a real bus.
                c.Baudrate = btr0btr1;
                c.Received.Clear();
                return TPCANStatus.PCAN_ERROR_OK;
            }
        }

        public static TPCANStatus Uninitialize(byte channel)
        {
            lock (bus)
            {
                Channel c;
                if (!bus.TryGetValue(channel, out c) || !c.Initialized)
                    return TPCANStatus.PCAN_ERROR_INITIALIZE;
                c.Initialized = false;
                c.ListenOnly = false;
                c.Received.Clear();
                return TPCANStatus.PCAN_ERROR_OK;
            }
        }

        public static TPCANStatus Reset(byte channel)
        {
            lock (bus)
            {
                Channel c;
                if (!bus.TryGetValue(channel, out c) || !c.Initialized)
                    return TPCANStatus.PCAN_ERROR_INITIALIZE;
                c.Received.Clear();
                return TPCANStatus.PCAN_ERROR_OK;
            }
        }

        public static TPCANStatus Read(byte channel, out TPCANMsg message, out TPCANTimestamp timestamp)
        {
            message = new TPCANMsg { DATA = new byte[8] };
            timestamp = new TPCANTimestamp();
            lock (bus)
            {
                Channel c;
                if (!bus.TryGetValue(channel, out c) || !c.Initialized)
                    return TPCANStatus.PCAN_ERROR_INITIALIZE;
                if (c.Received.Count == 0)
                    return TPCANStatus.PCAN_ERROR_QRCVEMPTY;
                KeyValuePair<TPCANMsg, long> frame = c.Received.Dequeue();
                message = frame.Key;
                ulong millis = (ulong)(frame.Value / 1000);
                timestamp.millis = (uint)millis;
                timestamp.millis_overflow = (ushort)(millis >> 32);
                timestamp.micros = (ushort)(frame.Value % 1000);
                return TPCANStatus.PCAN_ERROR_OK;
            }
        }

        public static TPCANStatus Write(byte channel, ref TPCANMsg message)
        {
            lock (bus)
            {
                Channel c;
                if (!bus.TryGetValue(channel, out c) || !c.Initialized)
                    return TPCANStatus.PCAN_ERROR_INITIALIZE;
                bool extended = (message.MSGTYPE & TPCANMessageType.PCAN_MESSAGE_EXTENDED) != 0;
                if (c.ListenOnly || message.LEN > 8 || message.ID > (extended ? 0x1FFFFFFFu : 0x7FFu))
                    return TPCANStatus.PCAN_ERROR_ILLPARAMTYPE;
                TPCANMsg copy = message;
                copy.DATA = new byte[8];
                if ((message.MSGTYPE & TPCANMessageType.PCAN_MESSAGE_RTR) == 0 && message.DATA != null)
                    Array.Copy(message.DATA, copy.DATA, Math.Min(message.LEN, message.DATA.Length));
                // Timestamps come from a Stopwatch started when this class is initialized, not
                // from the adapter's hardware clock.
                long micros = clock.ElapsedTicks * 1000000 / Stopwatch.Frequency;
                // Write succeeds even when no other channel is initialized to take the frame, and
                // no bus error such as PCAN_ERROR_BUSOFF is ever returned. On a real bus, a frame
                // that no node acknowledges raises bus errors.
                foreach (Channel other in bus.Values)
                    if (other != c && other.Initialized)
                        other.Received.Enqueue(new KeyValuePair<TPCANMsg, long>(copy, micros));
                return TPCANStatus.PCAN_ERROR_OK;
            }
        }

        public static TPCANStatus GetValue(byte channel, TPCANParameter parameter, out uint buffer, uint bufferLength)
        {
            buffer = 0;
            lock (bus)
            {
                Channel c;
                bool known = bus.TryGetValue(channel, out c);
                switch (parameter)
                {
                    case TPCANParameter.PCAN_CHANNEL_CONDITION:
                        buffer = known ? PCAN_CHANNEL_AVAILABLE : PCAN_CHANNEL_UNAVAILABLE;
                        return TPCANStatus.PCAN_ERROR_OK;
                    case TPCANParameter.PCAN_LISTEN_ONLY:
                        if (!known) return TPCANStatus.PCAN_ERROR_ILLHW;
                        buffer = c.ListenOnly ? PCAN_PARAMETER_ON : PCAN_PARAMETER_OFF;
                        return TPCANStatus.PCAN_ERROR_OK;
                    case TPCANParameter.PCAN_RECEIVE_EVENT:
                        if (!known || !c.Initialized) return TPCANStatus.PCAN_ERROR_INITIALIZE;
                        buffer = c.ReceiveEvent;
                        return TPCANStatus.PCAN_ERROR_OK;
                }
                return TPCANStatus.PCAN_ERROR_ILLPARAMTYPE;
            }
        }

        /// <summary>
        /// The receive event is kept but never signalled: a handle from this process can't be
        /// signalled from here, so readers poll Read.
        /// </summary>
        public static TPCANStatus SetValue(byte channel, TPCANParameter parameter, ref uint buffer, uint bufferLength)
        {
            lock (bus)
            {
                Channel c;
                if (!bus.TryGetValue(channel, out c))
                    return TPCANStatus.PCAN_ERROR_ILLHW;
                switch (parameter)
                {
                    case TPCANParameter.PCAN_LISTEN_ONLY:
                        c.ListenOnly = buffer == PCAN_PARAMETER_ON;
                        return TPCANStatus.PCAN_ERROR_OK;
                    case TPCANParameter.PCAN_RECEIVE_EVENT:
                        if (!c.Initialized) return TPCANStatus.PCAN_ERROR_INITIALIZE;
                        c.ReceiveEvent = buffer;
                        return TPCANStatus.PCAN_ERROR_OK;
                }
                return TPCANStatus.PCAN_ERROR_ILLPARAMTYPE;
            }
        }
    }
}
