using CANLib;
using LogWrapper;
using log4net;
using System;
using System.Linq;

namespace LoadLogFileCANLib
{
    /// <summary>
    /// Reads one log file on its own thread and hands each message to the transmit delegate,
    /// honoring the stop and pause events between messages.
    /// </summary>
    class LoadLogWorkerThread
    {
        // for logging
        private static readonly ILog log = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType);

        // for controlling the thread
        private System.Threading.ManualResetEvent _EventStop;
        /// <summary>
        /// Pause works inverted: the read loop only advances while this event is set, so resetting
        /// it holds playback.
        /// </summary>
        private System.Threading.ManualResetEvent _EventPause;

        // for data communication between threads
        private NewCanMsgDelegate _transmittNewCANMsgHandler;

        // to stop playback when reaching end of log file
        private ForceCANtraceToGoOffBus _ForceCANtraceOffBus;

        private string _logFileName;
        private int _playbackChannel;
        private bool _realTimeLogPlayBack;
        private bool _loopPlayback;

        // for the playback progress: messages in the file and read so far in this pass
        private int _messagesInFile;
        private int _messagesRead;
        /// <summary>
        /// Negative while no file is open; Run resets it to -1 after closing.
        /// </summary>
        private int _fileHandle;

        // formats of CAN log files
        private static int ASC_FORMAT = 1;
        private static int CSV_FORMAT = 2;
        private static int BLF_FORMAT = 3;
        private static int UNKNOWN_FORMAT = -1;
        /// <summary>
        /// Overwritten by the constructor from the file extension; UNKNOWN_FORMAT is still passed
        /// to the reader, which then reports an error code.
        /// </summary>
        private int _format = ASC_FORMAT;

        // functions to set timer resolution to 1 ms, improving accuracy of waiting when using LogWrapper
        [System.Runtime.InteropServices.DllImport("winmm.dll", EntryPoint = "timeBeginPeriod", SetLastError = true)]
        private static extern uint TimeBeginPeriod(uint uMilliseconds);
        [System.Runtime.InteropServices.DllImport("winmm.dll", EntryPoint = "timeEndPeriod", SetLastError = true)]
        private static extern uint TimeEndPeriod(uint uMilliseconds);

        /// <summary>
        /// PlaybackChannel -1 keeps each message's logged channel, 0 uses channel 0, and a positive
        /// value forces every message onto that channel as a transmitted playback frame.
        /// </summary>
        public LoadLogWorkerThread(NewCanMsgDelegate TransmitNewCANmsgHandler, System.Threading.ManualResetEvent eventStopThread, System.Threading.ManualResetEvent eventPauseThread, ForceCANtraceToGoOffBus forceCANtraceOffBus, string LogFileName, bool RealTimeLogPlayBack, int PlaybackChannel, bool LoopPlayback)
        {
            log.Debug("Load log worker thread " + LogFileName);

            this._transmittNewCANMsgHandler = TransmitNewCANmsgHandler;
            this._ForceCANtraceOffBus = forceCANtraceOffBus;
            this._EventStop = eventStopThread;
            this._EventPause = eventPauseThread;
            this._logFileName = LogFileName;
            this._realTimeLogPlayBack = RealTimeLogPlayBack;
            this._playbackChannel = PlaybackChannel;
            this._loopPlayback = LoopPlayback;

            // determine the log file type based on the file extension
            string logFileExtension = System.IO.Path.GetExtension(this._logFileName).ToLowerInvariant();

            // The extension is lowercased first, so ".ASC" and ".asc" map alike.
            switch (logFileExtension)
            {
                case ".asc":
                case ".txt":    // accepting text files since Vector CANalyzer logger writes .txt
                case ".log":    // accepting log files since GM Tech1 Logger writes .log
                    this._format = ASC_FORMAT;
                    break;

                case ".blf":
                    this._format = BLF_FORMAT;
                    break;

                case ".csv":
                    this._format = CSV_FORMAT;
                    break;

                default:
                    this._format = UNKNOWN_FORMAT;
                    break;
            }

            return;
        }

        /// <summary>
        /// Percentage of the file's messages played in the current pass.
        /// </summary>
        public int Progress
        {
            get { return this._messagesInFile == 0 ? 0 : (int)(100L * this._messagesRead / this._messagesInFile); }
        }

        // reads the file once to count its messages, for the playback progress
        private int CountMessages(char[] fileName)
        {
            double timeStamp = 0;
            short channel = 0;
            int canId = 0, dlc = 0, count = 0;
            bool isErrorFrame = false, isExtended = false, isTx = false, isRemoteFrame = false;
            bool isFDChannel = false, isFDFormatIndicator = false, isBitRateSwitch = false, isFDErrorStateIndicator = false;
            Byte[] data = new Byte[64];

            int handle = LogWrapper.LogWrapper.CML_OpenFile(fileName, this._format, 1);
            int errorCode = 0;
            // frames (0) and lines that don't parse (-4) are both read steps of the playback
            while (handle >= 0 && (errorCode == 0 || errorCode == -4))
            {
                errorCode = LogWrapper.LogWrapper.CML_ReadNextMessage(handle, ref timeStamp, ref channel, ref canId, ref isExtended, ref isTx, ref isRemoteFrame, ref dlc, data, ref isErrorFrame, ref isFDChannel, ref isFDFormatIndicator, ref isBitRateSwitch, ref isFDErrorStateIndicator);
                if (errorCode == 0 || errorCode == -4)
                {
                    count++;
                }
            }
            LogWrapper.LogWrapper.CML_CloseFile(handle);
            return count;
        }

        public void Run()
        {
            log.Debug("Run thread " + this._logFileName);

            double timeStamp = 0;
            short channel = 0;
            int canId = 0;
            int dlc = 0;
            bool isErrorFrame = false;
            bool isExtended = false;
            bool isTx = false;
            bool isRemoteFrame = false;
            Byte[] data = new Byte[64];

            bool isFDChannel = false;
            bool isFDFormatIndicator = false;    //if true, it is CAN FD message
            bool isBitRateSwitch = false;
            bool isFDErrorStateIndicator = false; //states that errors were detected while sending this message

            int errorCode;

            try
            {
                // increasing resolution of waits
                TimeBeginPeriod(1);
                // Opening waits 200 ms before reading the file.
                System.Threading.Thread.Sleep(200); // making sure that the hardware is ready when in playback mode

                // the native call takes the name with its terminating NUL
                char[] fileName = (this._logFileName + "\0").ToCharArray();
                this._fileHandle = LogWrapper.LogWrapper.CML_OpenFile(fileName, this._format, 1);
                if (this._fileHandle >= 0)
                {
                    this._messagesInFile = CountMessages(fileName);
                }

                // Negative handles are error codes; the loop below is skipped, so only the warning
                // and taking the tool off the bus happen.
                if (this._fileHandle < 0)
                {
                    string errorMsgString = ""; 
                    if (this._fileHandle == -3)
                    {
                         errorMsgString = this._logFileName.ToString() + "\n\n" + "Invalid log file.";
                    }
                    else if (this._fileHandle == -2)
                    {
                         errorMsgString = this._logFileName.ToString() + "\n\n" + "File format is not supported.";
                    }
                    else if (this._fileHandle == -7)
                    {
                        errorMsgString = this._logFileName.ToString() + "\n\n" + "File not found. Please check the file name and path.";
                    }
                    else
                    {
                        errorMsgString = "Error opening log file!";
                    }
                    System.Windows.Forms.MessageBox.Show(errorMsgString, "Error reading log file", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    // Going off the bus runs on its own thread, so this worker can reach its
                    // finally block and close the handle without waiting for it.
                    System.Threading.Thread TurnOffBusThread = new System.Threading.Thread(new System.Threading.ThreadStart(_ForceCANtraceOffBus));
                    TurnOffBusThread.Start();
                }

                int TimeDiffErrorLastCall = 0;
                // main loop for reading the log file
                while ((this._fileHandle >= 0) )
                {
                    errorCode = LogWrapper.LogWrapper.CML_ReadNextMessage(this._fileHandle, ref timeStamp, ref channel, ref canId, ref isExtended, ref isTx, ref isRemoteFrame, ref dlc, data, ref isErrorFrame, ref isFDChannel, ref isFDFormatIndicator, ref isBitRateSwitch, ref isFDErrorStateIndicator);
                    if (errorCode != -5)
                    {
                        this._messagesRead++;
                    }
                    // Looping starts the file again from its first message, with the real-time
                    // offset taken anew; a file without messages isn't looped.
                    if (errorCode == -5 && this._loopPlayback && this._messagesRead > 0)
                    {
                        LogWrapper.LogWrapper.CML_CloseFile(this._fileHandle);
                        this._fileHandle = LogWrapper.LogWrapper.CML_OpenFile(fileName, this._format, 1);
                        this._messagesRead = 0;
                        TimeDiffErrorLastCall = 0;
                        continue;
                    }
                    // End of file does not return at once: setting the stop event makes the stop
                    // check after this message end the thread.
                    if (errorCode == -5)         // check for end of log file
                    {
                        // Only channel 0 or -1 takes the tool off the bus; with a positive
                        // playback channel the bus stays on after the log ends.
                        if ((this._playbackChannel == 0) || (this._playbackChannel == -1))
                        {
                            System.Threading.Thread TurnOffBusThread = new System.Threading.Thread(new System.Threading.ThreadStart(_ForceCANtraceOffBus));
                            TurnOffBusThread.Start();
                        }
                        this._EventStop.Set();
                    }
                    // A parse error in a non-BLF file is skipped silently and reading goes on with
                    // the next message.
                    if (errorCode == -4)      // check for log file parsing error
                    {
                        if (this._format == BLF_FORMAT)
                        {
                            System.Windows.Forms.MessageBox.Show("Log reader encountered a problem while reading the BLF log file: Log file was empty or corrupted", "Error reading log file", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                            if ((this._playbackChannel == 0) || (this._playbackChannel == -1))
                            {
                                System.Threading.Thread TurnOffBusThread = new System.Threading.Thread(new System.Threading.ThreadStart(_ForceCANtraceOffBus));
                                TurnOffBusThread.Start();
                            }
                            this._EventStop.Set();
                        }
                    }
                    if (errorCode == 0)
                    {                       
                        // Transmit the message
                        CanMessageData msg = new CanMessageData();

                        msg.CanId_32bit = (uint)canId;
                        msg.Dlc = (uint)dlc;
                        msg.Time = timeStamp;
                        if (this._playbackChannel == -1)
                        {
                            msg.SoftwareChannel = (int)channel;
                        }
                        else
                        {
                            msg.SoftwareChannel = this._playbackChannel;
                        }
                        msg.isExtended = isExtended;
                        msg.isErrorFrame = isErrorFrame;
                        msg.isRemoteFrame = isRemoteFrame;

                        msg.isFDChannel = isFDChannel;
                        msg.isFDFormatIndicator = isFDFormatIndicator;
                        msg.isBitRateSwitch = isBitRateSwitch;
                        msg.isFDErrorStateIndicator = isFDErrorStateIndicator;

                        if (isTx == true)
                        {
                            msg.TXRX = "Tx";
                            msg.IsTx = true;
                        }
                        else
                        {
                            msg.TXRX = "Rx";
                            msg.IsTx = false;
                        }

                        // Copies only dlc bytes; the data buffer holds 64, enough for CAN FD
                        // payloads.
                        for (int i = 0; i < dlc; i++)
                        {
                            msg.CanData[i] = data[i];
                        }
                        // Applied after the Tx/Rx copy, so on a forced channel logged Rx frames
                        // are also sent as Tx.
                        if (this._playbackChannel > 0)
                        {
                            msg.IsTx = true;
                            msg.TXRX = "Tx";
                            msg.IsPlayback = true;
                        }

                        if (this._realTimeLogPlayBack == true)
                        {
                            // Zero doubles as "not yet set", so the offset is fixed on the first
                            // message; if the offset happens to compute to exactly 0 it is taken
                            // again on the next message.
                            if (TimeDiffErrorLastCall == 0)
                            {
                                // store the offset between what is being played back from the log and the realtime transmitted CAN msgs
                                TimeDiffErrorLastCall = (Environment.TickCount - (int)(1000.0 * timeStamp));
                            }

                            // figure out how much realtime has passed since we started transmitting CAN messages
                            int currentRealTimeMsgTransmitted = Environment.TickCount - TimeDiffErrorLastCall;
                            // figure out the difference between this realtime and the timestamp in the log in ms
                            int realTimeTimeStampDifference = (int)((1000.0 * timeStamp) - currentRealTimeMsgTransmitted);
                            // wait until its time to transmit this data stored in realtimeTimeStampDifference
                            if (realTimeTimeStampDifference > 0)
                            {
                                // A 3500 ms gap sleeps 1000 three times, checking stop after each,
                                // then sleeps the last 500 ms.
                                while (realTimeTimeStampDifference > 1000) // sleeps in increments of 1s. This way the thread will stop if you hit the stop button
                                {
                                    System.Threading.Thread.Sleep(1000);
                                    realTimeTimeStampDifference -= 1000;

                                    if (this._EventStop.WaitOne(0, true) == true)
                                    {
                                        return;     // kill the run loop
                                    }
                                }
                                System.Threading.Thread.Sleep(realTimeTimeStampDifference);
                            }
                        }

                        // transmit the new CAN Message
                        this._transmittNewCANMsgHandler(msg);
                    }

                    // get the current time and wait until right before we have to transmit the next CAN msg
                    
                    int timeBeforeCanMessageReadFromLog = Environment.TickCount;
                    // Runs at least once per read, so stop is always checked; while paused it
                    // rechecks every 100 ms.
                    do
                    {
                        if (this._EventStop.WaitOne(0, true) == true)
                        {
                            return;
                        }
                    }
                    while (this._EventPause.WaitOne(100, false) == false);   // waits 100ms after timeBeforeCanMessageReadFromLog for the pause event and if not found loops again and waits another 100ms


                    // now that we got past the loop, we have to move TimeDiffErrorLastCall forward by the time spent inside the loop
                    int totalTimeInLoop = Environment.TickCount - timeBeforeCanMessageReadFromLog;
                    // Time spent paused is added to the offset so playback resumes where it
                    // stopped instead of rushing to catch up. Example: a 5000 ms pause shifts
                    // every later deadline by 5000 ms.
                    TimeDiffErrorLastCall += totalTimeInLoop;
                }
                return;
            }
            catch (Exception E)
            {
                // Any exception ends playback with a dialog; the finally block still closes the
                // file and restores the timer.
                System.Windows.Forms.MessageBox.Show(E.ToString());
            }
            finally
            {
                // Also runs after the early returns for stop, so the handle is always passed to
                // CML_CloseFile and cleared, even when the open failed.
                LogWrapper.LogWrapper.CML_CloseFile(this._fileHandle);
                this._fileHandle = -1;

                // restoring old timing resolution
                TimeEndPeriod(1);
            }
        }
    }
}
