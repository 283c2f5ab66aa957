/*
 * Sends a configurable CAN frame once or repeatedly. The properties edit a template
 * CanMessageData, and each timer tick sends Burst fresh copies of it, each carrying StopSend as
 * its stop callback. StartSend stores the send and stop handlers, activates the protocol engine
 * and starts a periodic timer, or a single shot for interval zero. If the primary timer fails to
 * start, a System.Timers.Timer takes over. Frames over 8 bytes go to the engine's transport
 * sending, and frames the engine raises as external go straight to the send handler.
 */
using System;
using System.Windows.Forms;
using System.Timers;
using System.Threading;

namespace CANLib
{
    public class SendCanMessage
    {
        /// <summary>
        /// Primary timer; _sendTimerBackup runs the same tick handler only when starting this one
        /// throws.
        /// </summary>
        MMTimer _sendTimer;

        System.Timers.Timer _sendTimerBackup;
        int _intervall;
        int _burst;

        string _messageComment;

        /// <summary>
        /// Send handler stored by StartSend; both the engine forwarding and every tick call it, so
        /// it has to be set before either happens.
        /// </summary>
        NewCanMsgDelegate sendCanFrame;
        CanMessageData _messageToSend;
        protected IProtocolEngine _iProtocolEngine = null;
        private bool _sendingActivated;

        /// <summary>
        /// Holds one handler, because StartSend assigns it rather than adding, which replaces any
        /// earlier one.
        /// </summary>
        private event StoppedSendingHandle StopSendingEvent;

        public SendCanMessage(IProtocolEngine iProtocolEngine)
            : base()
        {
            _messageToSend = new CanMessageData();
            // Intervall is set while _sendTimer is still null, which is why its setter checks for
            // null.
            Burst = 1;
            Intervall = 0;
            _sendTimer = new MMTimer();
            _sendTimerBackup = new System.Timers.Timer();
            _sendTimerBackup.Elapsed += new ElapsedEventHandler(_sendTimerBackup_Elapsed);
            _sendTimer.Resolution = 1;
            _sendTimer.Tick += new EventHandler(_sendTimer_Tick);

            _iProtocolEngine = iProtocolEngine;
            _iProtocolEngine.NewExternalCanMessageEvent += new NewCanMsgDelegate(_iProtocolEngine_NewExternalCanMessageEvent);
        }

        void _sendTimerBackup_Elapsed(object sender, ElapsedEventArgs e)
        {
            _sendTimer_Tick(sender, e);
        }

        /// <summary>
        /// Frames the engine emits for the bus go out through the same handler as timer frames.
        /// </summary>
        void _iProtocolEngine_NewExternalCanMessageEvent(CanMessageData inData)
        {
            sendCanFrame(inData);
        }

        void _sendTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                for (int i = 0; i < Burst; i++)
                {
                    // Thrown to leave the burst loop at once when sending was stopped; the catch
                    // below treats it like any send failure.
                    if (_sendingActivated == false)
                        throw new ApplicationException();

                    // A payload above 8 bytes, judged by Dlc or array length, goes to the engine's
                    // transport sending, and the engine also gets StopSend so it can end sending.
                    if (_messageToSend.Dlc > 8 || _messageToSend.CanData.Length > 8)
                    {
                        _iProtocolEngine.StartSendingTransportProtocol(
                            new CanMessageData(_messageToSend, new StopSendDelegate(StopSend)),
                            new StopSendDelegate(StopSend));
                    }
                    else
                    {
                        sendCanFrame(new CanMessageData(_messageToSend, new StopSendDelegate(StopSend)));
                    }
                }
            }
            catch (ApplicationException)
            {
                // Any ApplicationException, CANException included, ends sending until StartSend is
                // called again.
                _sendingActivated = false;
                StopSend();
            }
            finally 
            {
                // With interval 0 the tick is a single send, so sending ends after this burst even
                // when nothing failed.
                if (_intervall == 0)
                {
                    StopSend();
                }
            }
        }

        public String Comments
        {
            get
            {
                return _messageComment;
            }

            set
            {
                _messageComment = value;
            }
        }

        public String DlcString
        {
            get
            {
                return Convert.ToString(_messageToSend.Dlc);
            }

            set
            {
                // Parses a decimal string, where a non-number throws FormatException; assigning
                // through Dlc may replace the payload array.
                _messageToSend.Dlc = Convert.ToUInt32(value);
            }
        }

        public String SoftwareChannelString
        {
            get
            {
                return Convert.ToString(_messageToSend.SoftwareChannel);
            }

            set
            {
                _messageToSend.SoftwareChannel = Convert.ToInt32(value);
            }
        }

        public virtual int SoftwareChannel
        {
            get
            {
                return _messageToSend.SoftwareChannel;
            }

            set
            {
                _messageToSend.SoftwareChannel = value;
            }
        }

        /// <summary>
        /// Call after configuring the template; a non-zero Intervall must lie within the primary
        /// timer's period limits.
        /// </summary>
        public void StartSend(StoppedSendingHandle stopHandle, NewCanMsgDelegate sendHandle)
        {
            TimerCaps c = MMTimer.Capabilities;
            sendCanFrame = sendHandle;
            _sendingActivated = true;
            StopSendingEvent = stopHandle;
            try
            {
                // The engine is named after the identifier in hex, so 0x123 gives "Sending unit
                // canid 0x123".
                _iProtocolEngine.Activate("Sending unit canid 0x" + _messageToSend.CanId_32bit.ToString("X"));

                // Configure the timer according to the interval.
                // Use the fastest timer, if period=0.
                if (_intervall == 0)
                {
                    _sendTimer.Mode = TimerMode.OneShot;
                    _sendTimer.Period = 1;
                    _sendTimerBackup.AutoReset = false;
                }
                else
                {
                    _sendTimerBackup.AutoReset = true;
                    // An out-of-range interval throws CANException, which is caught below and
                    // shown in a message box, and then no timer is started.
                    if (_intervall < MMTimer.Capabilities.periodMin || _intervall > MMTimer.Capabilities.periodMax)
                        throw new CANException("Bad intervall max: " + MMTimer.Capabilities.periodMax.ToString() + " min: " + MMTimer.Capabilities.periodMin.ToString());

                    _sendTimer.Mode = TimerMode.Periodic;
                    _sendTimer.Period = _intervall;
                    _sendTimerBackup.Interval = _intervall;
                }
                try 
                {
                    _sendTimer.Start();
                }
                catch(TimerStartException)
                {
                    // Either start failure switches to the backup timer, which was configured
                    // above alongside the primary one.
                    _sendTimerBackup.Start();
                }
                catch (ThreadStartException)
                {
                    _sendTimerBackup.Start();
                }
            }
            catch (CANException mess)
            {
                MessageBox.Show(mess.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error,
                                MessageBoxDefaultButton.Button1, 0);
            }
        }

        /// <summary>
        /// Reached from callers, from the tick handler and through the stop callback on sent copies
        /// and the engine. It raises StopSendingEvent on every call.
        /// </summary>
        public void StopSend()
        {
            _sendTimer.Stop();
            _sendTimerBackup.Stop();
            _iProtocolEngine.DeActivate();
            _sendingActivated = false;
            if (StopSendingEvent != null)
                StopSendingEvent(this);
        }

        public bool SendingActivated
        {
            get
            {
                return _sendingActivated;
            }
        }

        public int Intervall
        {
            get
            {
                return _intervall;
            }

            set
            {
                // Stores the interval first. If a timer is running, it is stopped, reconfigured as
                // in StartSend and restarted. An out-of-range value throws CANException to the
                // caller and leaves the primary timer stopped.
                _intervall = value;
                if (_sendTimer != null)
                {
                    if (_sendTimer.IsRunning == true)
                    {
                        _sendTimer.Stop();
                        if (_intervall == 0)
                        {
                            _sendTimer.Mode = TimerMode.OneShot;
                            _sendTimer.Period = 1;
                        }
                        else
                        {
                            if (_intervall < MMTimer.Capabilities.periodMin || _intervall > MMTimer.Capabilities.periodMax)
                                throw new CANException("Bad intervall max: " + MMTimer.Capabilities.periodMax.ToString() + " min: " + MMTimer.Capabilities.periodMin.ToString());

                            _sendTimer.Mode = TimerMode.Periodic;
                            _sendTimer.Period = _intervall;
                        }

                        _sendTimer.Start();
                    }
                    else if (_sendTimerBackup.Enabled == true)
                    {
                        _sendTimerBackup.Stop();
                        if (_intervall == 0)
                        {
                            _sendTimerBackup.AutoReset = false;
                        }
                        else
                        {
                            _sendTimerBackup.AutoReset = true;
                            _sendTimerBackup.Interval = _intervall;
                        }

                        _sendTimerBackup.Start();
                    }
                }
            }
        }

        public int Burst
        {
            get
            {
                return _burst;
            }

            set
            {
                // Number of copies sent per tick; zero sends nothing, yet an interval-0 tick still
                // ends sending.
                _burst = value;
            }
        }

        public virtual UInt32 Dlc
        {
            get
            {
                return _messageToSend.Dlc;
            }

            set
            {
                // Changing Dlc replaces the template's payload with a zeroed array, so set Dlc
                // before CanData.
                _messageToSend.Dlc = value;
            }
        }

        public virtual Byte[] CanData
        {
            get
            {
                return _messageToSend.CanData;
            }

            set
            {
                // Stores the caller's array itself, so later edits to it change what the next tick
                // sends, while frames already sent hold their own copies.
                _messageToSend.CanData = value;
            }
        }

        public virtual bool isErrorFrame
        {
            get
            {
                return _messageToSend.isErrorFrame;
            }
            set
            {
                _messageToSend.isErrorFrame = value;
            }
        }

        public virtual UInt32 CanId_32bit
        {
            get
            {
                return _messageToSend.CanId_32bit;
            }

            set
            {
                _messageToSend.CanId_32bit = value;
            }
        }

        public virtual UInt32 CanId_29bit
        {
            get
            {
                return _messageToSend.CanId_29bit;
            }
            set
            {
                _messageToSend.CanId_29bit = value;
            }
        }

        public virtual String MessageName
        {
            get
            {
                return _messageToSend.MessageName;
            }
            set
            {
                _messageToSend.MessageName = value;
            }
        }

        public virtual bool isExtended
        {
            get
            {
                return _messageToSend.isExtended;
            }
            set
            {
                _messageToSend.isExtended = value;
            }
        }

        public bool isRemoteFrame
        {
            get
            {
                return _messageToSend.isRemoteFrame;
            }
            set
            {
                _messageToSend.isRemoteFrame = value;
            }
        }

        public virtual bool isFDFormatindicator
        {
            get
            {
                return _messageToSend.isFDFormatIndicator;
            }

            set
            {
                _messageToSend.isFDFormatIndicator = value;
            }
        }

        // CAN FD Bit rate switch
        public virtual bool isBitRateSwitch
        {
            get
            {
                return _messageToSend.isBitRateSwitch;
            }

            set
            {
                _messageToSend.isBitRateSwitch = value;
            }
        }

        public String TXRX
        {
            get
            {
                return _messageToSend.TXRX;
            }
            set
            {
                _messageToSend.TXRX = value;
            }
        }
    }
}
