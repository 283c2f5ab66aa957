// Stand-in for Softing's CAN Layer 2 .NET interface (CANL2dotNET): the calls SoftingCANLib makes.
// A loopback interface (serial 47110) with two channels on one virtual bus. A frame sent on a
// channel is reported back to it as sent (SEND_* callback) and to every other channel in FIFO mode
// as received (RCV_* callback), through its acceptance filter. Callbacks run on one thread per
// initialized channel.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Threading;

namespace CANL2dotNET
{
    public class CANL2Channel
    {
        public delegate void CANEventDelegate(PARAM_CLASS param, int type);

        public event CANEventDelegate CANEvent;

        private const int Ok = 0;
        private const int NotSuccessful = -1;
        private const int InvalidChannelHandle = -1000;
        private const uint Serial = 47110;
        private static readonly string[] channelNames = { "LoopbackCAN_1", "LoopbackCAN_2" };

        private static readonly object bus = new object();
        private static readonly List<CANL2Channel> open = new List<CANL2Channel>();

        private string _name;
        private bool _fifoMode;
        private L2CONFIG _config;
        private readonly Stopwatch _clock = new Stopwatch();
        private readonly Queue<KeyValuePair<PARAM_CLASS, int>> _callbacks = new Queue<KeyValuePair<PARAM_CLASS, int>>();
        private Thread _callbackThread;
        private bool _run;

        public static int CANL2_get_all_CAN_channels(uint u32ProvidedBufferSize, out uint u32NeededBufferSize,
                                                     out uint u32NumOfChannels, CHDSNAPSHOT[] pBuffer)
        {
            lock (bus)
            {
                u32NeededBufferSize = (uint)channelNames.Length;
                u32NumOfChannels = 0;
                if (pBuffer == null || u32ProvidedBufferSize < channelNames.Length || pBuffer.Length < channelNames.Length)
                    return NotSuccessful;
                for (int i = 0; i < channelNames.Length; i++)
                {
                    pBuffer[i] = new CHDSNAPSHOT
                    {
                        ChannelName = channelNames[i],
                        u32Serialnumber = Serial,
                        u32PhysCh = (uint)(i + 1),
                        bIsOpen = open.Exists(c => c._name == channelNames[i]) ? 1u : 0u,
                    };
                }
                u32NumOfChannels = (uint)channelNames.Length;
                return Ok;
            }
        }

        public int INIL2_intitialize_channel(string channelName)
        {
            lock (bus)
            {
                if (_name != null || Array.IndexOf(channelNames, channelName) < 0 || open.Exists(c => c._name == channelName))
                    return NotSuccessful;
                _name = channelName;
                _fifoMode = false;
                _clock.Restart();
                open.Add(this);
            }
            lock (_callbacks)
                _callbacks.Clear();
            _run = true;
            _callbackThread = new Thread(RaiseCallbacks) { IsBackground = true, Name = "CANL2 callbacks " + channelName };
            _callbackThread.Start();
            return Ok;
        }

        public int INIL2_close_channel()
        {
            lock (bus)
            {
                if (_name == null)
                    return InvalidChannelHandle;
                open.Remove(this);
                _name = null;
                _fifoMode = false;
            }
            lock (_callbacks)
            {
                _run = false;
                Monitor.PulseAll(_callbacks);
            }
            if (_callbackThread != Thread.CurrentThread)
                _callbackThread.Join();
            return Ok;
        }

        /// <summary>
        /// Sets the bit timing and goes on bus; the bus state is reported as a callback.
        /// </summary>
        public int CANL2_initialize_fifo_mode(L2CONFIG config)
        {
            lock (bus)
            {
                if (_name == null)
                    return InvalidChannelHandle;
                // Bit timing is only range-checked and stored, never applied. s32Sam,
                // s32OutputCtrl, bEnableAck and bEnableErrorframe are ignored. So channels set to
                // different bit rates still exchange frames here, which nodes at mismatched bit
                // rates cannot do on a real CAN bus.
                int quanta = 1 + config.s32Tseg1 + config.s32Tseg2;
                if (config.s32Prescaler < 1 || config.s32Prescaler > 64 || quanta < 4 || quanta > 25 || config.s32Sjw < 1)
                    return NotSuccessful;
                _config = config;
                _fifoMode = true;
                // This stub only ever reports error active. It never posts error-passive, bus-off,
                // error-frame or NOK callbacks, although those callback types exist for real
                // hardware to report bus errors.
                Post(new PARAM_CLASS { Bus_state = (int)E_CAN_STATE_BUS.CAN_BUS_STATE_ERROR_ACTIVE }, E_CALLBACK_TYPE_ID.CANL2_CALL_ID_BUSSTATE);
                return Ok;
            }
        }

        public int CANL2_reinitialize()
        {
            lock (bus)
            {
                if (_name == null)
                    return InvalidChannelHandle;
                _fifoMode = false;
                return Ok;
            }
        }

        public int CANL2_send_data(uint Ident, int Xtd, int DataLength, byte[] pData)
        {
            return Send(Ident, Xtd, DataLength, pData, false);
        }

        public int CANL2_send_remote(uint Ident, int Xtd, int DataLength)
        {
            return Send(Ident, Xtd, DataLength, null, true);
        }

        private int Send(uint ident, int xtd, int length, byte[] data, bool remote)
        {
            lock (bus)
            {
                if (_name == null)
                    return InvalidChannelHandle;
                if (!_fifoMode || length < 0 || length > 8 || ident > (xtd == 1 ? 0x1FFFFFFFu : 0x7FFu))
                    return NotSuccessful;
                // The sender gets its SEND_* callback even when no other channel is in FIFO mode
                // to take the frame. Under the CAN standard, a frame that no node acknowledges is
                // retransmitted rather than completed.
                foreach (CANL2Channel c in open)
                {
                    bool own = c == this;
                    if (!c._fifoMode || (!own && !c.Accepts(ident, xtd == 1)))
                        continue;
                    PARAM_CLASS p = new PARAM_CLASS { Ident = ident, DataLength = length };
                    if (!remote && data != null)
                        Array.Copy(data, p.RCV_data, Math.Min(length, data.Length));
                    E_CALLBACK_TYPE_ID type;
                    if (xtd == 1)
                        type = remote ? (own ? E_CALLBACK_TYPE_ID.CANL2_CALL_ID_SEND_REMOTE_EXT : E_CALLBACK_TYPE_ID.CANL2_CALL_ID_RCV_REMOTE_EXT)
                                      : (own ? E_CALLBACK_TYPE_ID.CANL2_CALL_ID_SEND_DATA_EXT : E_CALLBACK_TYPE_ID.CANL2_CALL_ID_RCV_DATA_EXT);
                    else
                        type = remote ? (own ? E_CALLBACK_TYPE_ID.CANL2_CALL_ID_SEND_REMOTE : E_CALLBACK_TYPE_ID.CANL2_CALL_ID_RCV_REMOTE)
                                      : (own ? E_CALLBACK_TYPE_ID.CANL2_CALL_ID_SEND_DATA : E_CALLBACK_TYPE_ID.CANL2_CALL_ID_RCV_DATA);
                    c.Post(p, type);
                }
                return Ok;
            }
        }

        private bool Accepts(uint ident, bool extended)
        {
            uint code = (uint)(extended ? _config.s32AccCodeXtd : _config.s32AccCodeStd);
            uint mask = (uint)(extended ? _config.s32AccMaskXtd : _config.s32AccMaskStd);
            return ((ident ^ code) & mask) == 0;
        }

        private void Post(PARAM_CLASS param, E_CALLBACK_TYPE_ID type)
        {
            param.Time = (ulong)(_clock.ElapsedTicks * (1000000.0 / Stopwatch.Frequency));
            lock (_callbacks)
            {
                _callbacks.Enqueue(new KeyValuePair<PARAM_CLASS, int>(param, (int)type));
                Monitor.Pulse(_callbacks);
            }
        }

        private void RaiseCallbacks()
        {
            while (true)
            {
                KeyValuePair<PARAM_CLASS, int> next;
                lock (_callbacks)
                {
                    while (_run && _callbacks.Count == 0)
                        Monitor.Wait(_callbacks);
                    if (!_run)
                        return;
                    next = _callbacks.Dequeue();
                }
                CANEventDelegate handler = CANEvent;
                if (handler != null)
                    handler(next.Key, next.Value);
            }
        }
    }
}
