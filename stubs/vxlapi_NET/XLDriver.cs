// Stand-in for Vector's XL Driver Library .NET wrapper (vxlapi_NET): the calls VectorCANLib makes.
// A loopback interface (serial 31200) with two CAN channels on one virtual bus. A frame sent on a
// channel comes back to the sending port flagged TX_COMPLETED and is received by every other port
// with an active channel. The notification handle is an event of the kernel32 stand-in, signalled
// while a port's receive queue holds events.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace vxlapi_NET
{
    public class XLDriver
    {
        /// <summary>
        /// There is one virtual interface with two CAN channels, kept in this process's static
        /// state. The real driver reports the Vector hardware attached, and ports in other
        /// processes never see these frames.
        /// </summary>
        private const int Channels = 2;
        private const uint DriverVersion = 0x0B010000;

        private class Port
        {
            public ulong AccessMask;
            public ulong PermissionMask;
            public ulong ActiveMask;
            public int Notification;
            public long ClockStart;
            public readonly Queue<XLClass.xl_event> Received = new Queue<XLClass.xl_event>();
        }

        private static readonly object bus = new object();
        private static readonly Dictionary<int, Port> ports = new Dictionary<int, Port>();
        private static readonly Stopwatch clock = Stopwatch.StartNew();
        private static readonly bool[] silent = new bool[Channels];
        private static readonly uint[] bitrate = new uint[Channels];
        private static int nextPort = 1;
        private static int openDrivers;

        [DllImport("kernel32.dll")]
        private static extern IntPtr CreateEventA(IntPtr attributes, int manualReset, int initialState, string name);

        [DllImport("kernel32.dll")]
        private static extern int SetEvent(IntPtr handle);

        [DllImport("kernel32.dll")]
        private static extern int CloseHandle(IntPtr handle);

        private static ulong AllChannels
        {
            get { return (1UL << Channels) - 1; }
        }

        private static ulong Nanoseconds(Port p)
        {
            return (ulong)((clock.ElapsedTicks - p.ClockStart) * (1000000000.0 / Stopwatch.Frequency));
        }

        private static void Enqueue(Port p, XLClass.xl_event e)
        {
            p.Received.Enqueue(e);
            if (p.Notification != 0)
                SetEvent((IntPtr)p.Notification);
        }

        public XLDefine.XL_Status XL_OpenDriver()
        {
            // This always succeeds and loads nothing, where the real call can fail when the driver
            // can't be opened. The count only gates XL_GetDriverConfig and XL_OpenPort.
            lock (bus)
                openDrivers++;
            return XLDefine.XL_Status.XL_SUCCESS;
        }

        public XLDefine.XL_Status XL_CloseDriver()
        {
            lock (bus)
                if (openDrivers > 0)
                    openDrivers--;
            return XLDefine.XL_Status.XL_SUCCESS;
        }

        public XLDefine.XL_Status XL_GetDriverConfig(ref XLClass.xl_driver_config driverConfig)
        {
            lock (bus)
            {
                if (openDrivers == 0)
                    return XLDefine.XL_Status.XL_ERR_CANNOT_OPEN_DRIVER;
                driverConfig.dllVersion = DriverVersion;
                driverConfig.channelCount = Channels;
                driverConfig.channel = new XLClass.xl_channel_config[Channels];
                for (int i = 0; i < Channels; i++)
                {
                    driverConfig.channel[i] = new XLClass.xl_channel_config
                    {
                        name = "Loopback CAN Channel " + (i + 1) + "\0",
                        channelIndex = (byte)i,
                        channelMask = 1UL << i,
                        channelBusCapabilities = (uint)(XLDefine.XL_BusCapabilities.XL_BUS_COMPATIBLE_CAN | XLDefine.XL_BusCapabilities.XL_BUS_ACTIVE_CAP_CAN),
                        serialNumber = 31200,
                    };
                    driverConfig.channel[i].busParams.outputMode = (byte)(silent[i] ? XLDefine.XL_OutputMode.XL_OUTPUT_MODE_SILENT : XLDefine.XL_OutputMode.XL_OUTPUT_MODE_NORMAL);
                }
                return XLDefine.XL_Status.XL_SUCCESS;
            }
        }

        /// <summary>
        /// Init access (the permission mask) goes to the first port that asks for a channel.
        /// </summary>
        public XLDefine.XL_Status XL_OpenPort(ref int portHandle, string userName, ulong accessMask, ref ulong permissionMask,
                                              uint rxQueueSize, XLDefine.XL_InterfaceVersion xlInterfaceVersion, XLDefine.XL_BusTypes busType)
        {
            lock (bus)
            {
                if (openDrivers == 0)
                    return XLDefine.XL_Status.XL_ERR_CANNOT_OPEN_DRIVER;
                if (busType != XLDefine.XL_BusTypes.XL_BUS_TYPE_CAN || accessMask == 0 || (accessMask & ~AllChannels) != 0)
                    return XLDefine.XL_Status.XL_ERR_WRONG_PARAMETER;
                ulong held = 0;
                foreach (Port other in ports.Values)
                    held |= other.PermissionMask;
                Port p = new Port { AccessMask = accessMask, PermissionMask = permissionMask & accessMask & ~held, ClockStart = clock.ElapsedTicks };
                portHandle = nextPort++;
                ports.Add(portHandle, p);
                permissionMask = p.PermissionMask;
                return XLDefine.XL_Status.XL_SUCCESS;
            }
        }

        public XLDefine.XL_Status XL_ClosePort(int portHandle)
        {
            lock (bus)
            {
                Port p;
                if (!ports.TryGetValue(portHandle, out p))
                    return XLDefine.XL_Status.XL_ERR_INVALID_PORT;
                ports.Remove(portHandle);
                if (p.Notification != 0)
                    CloseHandle((IntPtr)p.Notification);
                return XLDefine.XL_Status.XL_SUCCESS;
            }
        }

        public XLDefine.XL_Status XL_ActivateChannel(int portHandle, ulong accessMask, XLDefine.XL_BusTypes busType, XLDefine.XL_AC_Flags flags)
        {
            lock (bus)
            {
                Port p;
                if (!ports.TryGetValue(portHandle, out p))
                    return XLDefine.XL_Status.XL_ERR_INVALID_PORT;
                if (busType != XLDefine.XL_BusTypes.XL_BUS_TYPE_CAN || (accessMask & ~p.AccessMask) != 0)
                    return XLDefine.XL_Status.XL_ERR_INVALID_ACCESS;
                p.ActiveMask |= accessMask;
                if (flags == XLDefine.XL_AC_Flags.XL_ACTIVATE_RESET_CLOCK)
                    p.ClockStart = clock.ElapsedTicks;
                return XLDefine.XL_Status.XL_SUCCESS;
            }
        }

        public XLDefine.XL_Status XL_DeactivateChannel(int portHandle, ulong accessMask)
        {
            lock (bus)
            {
                Port p;
                if (!ports.TryGetValue(portHandle, out p))
                    return XLDefine.XL_Status.XL_ERR_INVALID_PORT;
                p.ActiveMask &= ~accessMask;
                return XLDefine.XL_Status.XL_SUCCESS;
            }
        }

        /// <summary>
        /// Hands out the port's receive event; queueLevel 1 signals it from the first event on.
        /// </summary>
        public XLDefine.XL_Status XL_SetNotification(int portHandle, ref int eventHandle, int queueLevel)
        {
            lock (bus)
            {
                Port p;
                if (!ports.TryGetValue(portHandle, out p))
                    return XLDefine.XL_Status.XL_ERR_INVALID_PORT;
                if (queueLevel != 1)
                    return XLDefine.XL_Status.XL_ERR_WRONG_PARAMETER;
                if (p.Notification == 0)
                    p.Notification = (int)CreateEventA(IntPtr.Zero, 0, p.Received.Count > 0 ? 1 : 0, null);
                eventHandle = p.Notification;
                return XLDefine.XL_Status.XL_SUCCESS;
            }
        }

        public XLDefine.XL_Status XL_CanSetChannelOutput(int portHandle, ulong accessMask, XLDefine.XL_OutputMode mode)
        {
            lock (bus)
            {
                Port p;
                if (!ports.TryGetValue(portHandle, out p))
                    return XLDefine.XL_Status.XL_ERR_INVALID_PORT;
                if ((accessMask & ~p.PermissionMask) != 0)
                    return XLDefine.XL_Status.XL_ERR_INVALID_ACCESS;
                for (int i = 0; i < Channels; i++)
                    if ((accessMask & (1UL << i)) != 0)
                        silent[i] = mode == XLDefine.XL_OutputMode.XL_OUTPUT_MODE_SILENT;
                return XLDefine.XL_Status.XL_SUCCESS;
            }
        }

        public XLDefine.XL_Status XL_CanSetChannelParams(int portHandle, ulong accessMask, XLClass.xl_chip_params chipParams)
        {
            lock (bus)
            {
                Port p;
                if (!ports.TryGetValue(portHandle, out p))
                    return XLDefine.XL_Status.XL_ERR_INVALID_PORT;
                if ((accessMask & ~p.PermissionMask) != 0)
                    return XLDefine.XL_Status.XL_ERR_INVALID_ACCESS;
                int quanta = 1 + chipParams.tseg1 + chipParams.tseg2;
                if (chipParams.bitrate == 0 || chipParams.bitrate > 1000000 || quanta < 4 || quanta > 25 || chipParams.sjw > chipParams.tseg2)
                    return XLDefine.XL_Status.XL_ERR_WRONG_PARAMETER;
                for (int i = 0; i < Channels; i++)
                    if ((accessMask & (1UL << i)) != 0)
                        bitrate[i] = chipParams.bitrate;
                return XLDefine.XL_Status.XL_SUCCESS;
            }
        }

        public XLDefine.XL_Status XL_CanTransmit(int portHandle, ulong accessMask, XLClass.xl_event xlEvent)
        {
            lock (bus)
            {
                Port p;
                if (!ports.TryGetValue(portHandle, out p))
                    return XLDefine.XL_Status.XL_ERR_INVALID_PORT;
                if (xlEvent.tag != XLDefine.XL_EventTags.XL_TRANSMIT_MSG || xlEvent.tagData.can_Msg.dlc > 8)
                    return XLDefine.XL_Status.XL_ERR_WRONG_PARAMETER;
                if ((accessMask & p.ActiveMask) != accessMask || accessMask == 0)
                    return XLDefine.XL_Status.XL_ERR_PORT_IS_OFFLINE;
                for (int i = 0; i < Channels; i++)
                    if ((accessMask & (1UL << i)) != 0 && silent[i])
                        return XLDefine.XL_Status.XL_ERR_TX_NOT_POSSIBLE;

                XLClass.xl_can_msg sent = xlEvent.tagData.can_Msg;
                XLDefine.XL_MessageFlags kept = sent.flags & XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_REMOTE_FRAME;
                byte[] data = new byte[8];
                if (kept == 0 && sent.data != null)
                    Array.Copy(sent.data, data, Math.Min(sent.dlc, sent.data.Length));
                // Every transmit completes, and the sender gets its TX_COMPLETED echo even when no
                // other port has an active channel. No error frame is ever produced, whereas on a
                // real bus a frame nobody acknowledges is retried and raises errors.
                foreach (Port r in ports.Values)
                {
                    bool own = r == p;
                    if (!own && r.ActiveMask == 0)
                        continue;
                    // Timestamps are Stopwatch nanoseconds since the receiving port was opened or
                    // last had its clock reset, not readings of a hardware clock.
                    XLClass.xl_event e = new XLClass.xl_event { tag = XLDefine.XL_EventTags.XL_RECEIVE_MSG, timeStamp = Nanoseconds(r) };
                    e.tagData.can_Msg.id = sent.id;
                    e.tagData.can_Msg.dlc = sent.dlc;
                    e.tagData.can_Msg.flags = own ? kept | XLDefine.XL_MessageFlags.XL_CAN_MSG_FLAG_TX_COMPLETED : kept;
                    e.tagData.can_Msg.data = (byte[])data.Clone();
                    Enqueue(r, e);
                }
                return XLDefine.XL_Status.XL_SUCCESS;
            }
        }

        public XLDefine.XL_Status XL_CanRequestChipState(int portHandle, ulong accessMask)
        {
            lock (bus)
            {
                Port p;
                if (!ports.TryGetValue(portHandle, out p))
                    return XLDefine.XL_Status.XL_ERR_INVALID_PORT;
                if ((accessMask & p.ActiveMask) == 0)
                    return XLDefine.XL_Status.XL_ERR_PORT_IS_OFFLINE;
                // The chip state is always error active, with both error counters left at zero,
                // where the real driver reports the controller's actual state and counters.
                XLClass.xl_event e = new XLClass.xl_event { tag = XLDefine.XL_EventTags.XL_CHIP_STATE, timeStamp = Nanoseconds(p) };
                e.tagData.chipState.busStatus = XLDefine.XL_BusStatus.XL_CHIPSTAT_ERROR_ACTIVE;
                Enqueue(p, e);
                return XLDefine.XL_Status.XL_SUCCESS;
            }
        }

        public XLDefine.XL_Status XL_Receive(int portHandle, ref XLClass.xl_event xlEvent)
        {
            lock (bus)
            {
                Port p;
                if (!ports.TryGetValue(portHandle, out p))
                    return XLDefine.XL_Status.XL_ERR_INVALID_PORT;
                if (p.Received.Count == 0)
                    return XLDefine.XL_Status.XL_ERR_QUEUE_IS_EMPTY;
                xlEvent = p.Received.Dequeue();
                return XLDefine.XL_Status.XL_SUCCESS;
            }
        }

        /// <summary>
        /// The loopback interface has no hardware configuration tool to open.
        /// </summary>
        public XLDefine.XL_Status XL_PopupHwConfig()
        {
            return XLDefine.XL_Status.XL_ERR_NOT_IMPLEMENTED;
        }
    }
}
