/*
 * Acts as a CAN device whose traffic comes from a log file instead of a bus. Set LogFileName,
 * RealTimeLogPlayBack, PlaybackChannel and LoopPlayback first. StartListening then resets the stop
 * events and starts a thread that builds a LoadLogWorkerThread and runs it. The device and the
 * worker share the stop and pause events, so StopListening and PauseThread steer the replay.
 * Sending throws, and most bus, bitrate and channel methods return fixed values or do nothing. The
 * serial number is built from WMI data for drive C and the processor.
 */
using System;
using System.Linq;
using System.Threading;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using System.Management;
using CANLib;
using log4net;
using LogWrapper;

namespace LoadLogFileCANLib
{
    /// <summary>
    /// Reports itself as always plugged in and without bitrates, warnings, silent mode or CAN FD,
    /// so the host sees a fixed, receive-only channel.
    /// </summary>
    public class LoadLogFileDevice: IDevice
    {
        private string _logFileName = "";
        private bool _realTimeLogPlayBack = false;
        private bool _loopPlayback = false;
        private LoadLogWorkerThread _worker;
        /// <summary>
        /// -1 means the channel comes from the log file. The PlaybackChannel setter ties
        /// _normalPlayback to this value.
        /// </summary>
        private int _playbackChannel = -1;
        private bool _normalPlayback = false;
        /// <summary>
        /// The logger is named after the declaring type, found by reflection.
        /// </summary>
        private static ILog log = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType);

        public LoadLogFileDevice(string Name)
        {
            // An empty name only skips the debug line. A null name throws here.
            if (Name.Length != 0)
            {
                log.Debug("Initialize " + Name);
            }
            // Wraps ThreadFinished, which has an empty body.
            m_DelegateThreadFinished = new DelegateThreadFinished(ThreadFinished);

            // Events used to signal the threads to stop and pause.
            _EventStopThread      = new ManualResetEvent(false);
            _EventThreadStopped   = new ManualResetEvent(false);
            // PauseThread(true) resets this event and PauseThread(false) sets it. It starts set, so
            // playback runs until paused.
            _EventPauseThread     = new ManualResetEvent(true);

            // Set the names and the serial number for this CAN-device
            base.Name             = Name;
            // Runs WMI queries against drive C and the processor during construction; where WMI
            // can't answer, the serial number is empty.
            base.SerialNumber     = HardwareSerialNumber;
        }

        private Thread m_WorkerThread;
        /// <summary>
        /// Set by StopListening and reset by StartListening. The worker is handed this same
        /// instance.
        /// </summary>
        private ManualResetEvent _EventStopThread;
        private ManualResetEvent _EventPauseThread;
        private ManualResetEvent _EventThreadStopped;

        public DelegateThreadFinished m_DelegateThreadFinished;

        /// <summary>
        /// Only NotImplementedException is caught. Any other WMI or string failure propagates,
        /// including out of the constructor.
        /// </summary>
        public string HardwareSerialNumber
        {
            get
            {
                // for now just make a unique S/N using drive C and CPU info
                try
                {
                    return getUniqueID("C");
                }
                catch (NotImplementedException)
                {
                    // WMI is not implemented on this platform
                    return string.Empty;
                }
            }
        }

        public string LogFileName
        {
            get { return _logFileName; }
            set { _logFileName = value; }
        }

        public bool RealTimeLogPlayBack
        {
            get { return _realTimeLogPlayBack; }
            set { _realTimeLogPlayBack = value; }
        }

        /// <summary>
        /// When set, playback starts again from the beginning of the file at its end.
        /// </summary>
        public bool LoopPlayback
        {
            get { return _loopPlayback; }
            set { _loopPlayback = value; }
        }

        /// <summary>
        /// How far the running or last playback got through the file, 0 to 100.
        /// </summary>
        public int PlaybackProgress
        {
            // Reads the most recent worker, so it keeps its last value after playback ends and is
            // 0 before the first start.
            get { return _worker == null ? 0 : _worker.Progress; }
        }

        public int PlaybackChannel
        {
            get { return _playbackChannel; }
            set
            {
                _playbackChannel = value;
                // Setting a channel overrides any earlier NormalPlayback value: 2 makes it false
                // and -1 makes it true.
                _normalPlayback = _playbackChannel == -1;
            }
        }

        public bool NormalPlayback
        {
           get { return _normalPlayback; }
           set { _normalPlayback = value; }
        }

        private void ThreadFinished()
        {
        }

        /// <summary>
        /// Runs on m_WorkerThread; Run returns only when this replay is over.
        /// </summary>
        private void WorkerThreadReadLogFile()
        {
            log.Debug("Setup worker thread");
            
            // Settings are copied into the worker when the thread starts. Changing LogFileName,
            // RealTimeLogPlayBack, PlaybackChannel or LoopPlayback afterwards does not affect a
            // replay already running.
            LoadLogWorkerThread ItemLoadLogWorkerThread = new LoadLogWorkerThread(CanMessageEvent, _EventStopThread, _EventPauseThread, forceCANtraceToGoOffBusHandle, _logFileName, _realTimeLogPlayBack, _playbackChannel, _loopPlayback);
            // Replaced on every start, so PlaybackProgress always follows the newest replay.
            _worker = ItemLoadLogWorkerThread;

            ItemLoadLogWorkerThread.Run();
        }


        /// <summary>
        /// The worker receives the delegate values these events hold when the thread starts.
        /// Handlers subscribed after StartListening are not called by that replay.
        /// </summary>
        public override event ForceCANtraceToGoOffBus forceCANtraceToGoOffBusHandle;
        /// <summary>
        /// Neither of these two events is raised anywhere in this class.
        /// </summary>
        public override event CANChipStateChangeDelegate onCANChipStateChange;
        public override event DeviceUnplugged onDeviceUnplugged;
        public override event NewCanMsgDelegate CanMessageEvent;
#region --- Methods inherited from IDevice Interface ---

        public override void StartListening()
        {
            // Clears a stop left from an earlier StopListening so the new thread doesn't quit at
            // once. The pause event is left alone, so a device that was paused starts paused.
            _EventStopThread.Reset();
            _EventThreadStopped.Reset();
            m_WorkerThread = new Thread(WorkerThreadReadLogFile);
            m_WorkerThread.Name = "Worker Thread Reading Logfile";
            m_WorkerThread.Start();
        }

        public override void GoOnBus()
        {
        }

        public override void GoOffBus()
        {
        }

        public override void StopListening()
        {
            // Only signals the stop and does not wait for the thread; the worker has to notice the
            // event.
            _EventStopThread.Set();
        }

        public void PauseThread(bool pauseThread)
        {
            // Change thread states
            if (pauseThread)
            {
                _EventPauseThread.Reset();
            }
            else
            {
                _EventPauseThread.Set();
            }
        }

        public override void SendCan(CanMessageData msg)
        {
            // The channel is receive-only, so every transmit attempt fails.
            throw new LoadLogFileException("Not possible to send CAN-data to this channel.");
        }

        private static string GetProcessorID()
        {
            string processorID = string.Empty;

            // If several processors answer, the last row wins. A null ProcessorId becomes a fixed
            // text.
            ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT ProcessorId FROM Win32_Processor");

            foreach (ManagementObject managementObject in searcher.Get())
                processorID = (string)managementObject["ProcessorId"];

            if (processorID == null)
            {
                processorID = "Virtual Machine";
            }       

            return processorID;
        }

        /// <summary>
        /// Expects a bare drive letter such as "C", which is placed into the WMI object path
        /// "win32_logicaldisk.deviceid="C:"".
        /// </summary>
        private static string getVolumeSerial(string drive)
        {
            ManagementObject disk = new ManagementObject(@"win32_logicaldisk.deviceid=""" + drive + @":""");
            disk.Get();
            string volumeSerial = disk["VolumeSerialNumber"].ToString();
            disk.Dispose();
            return volumeSerial;
        }

        private string getUniqueID(string drive)
        {
            // An empty drive picks the root of the first ready drive, for example "D:\" trimmed
            // below to "D".
            if (drive == string.Empty)
            {
                foreach (DriveInfo compDrive in DriveInfo.GetDrives())
                {
                    if (compDrive.IsReady)
                    {
                        drive = compDrive.RootDirectory.ToString();
                        break;
                    }
                }
            }

            if (drive.EndsWith(":\\"))
            {
                //C:\ -> C
                drive = drive.Substring(0, drive.Length - 2);
            }

            string volumeSerial = getVolumeSerial(drive);
            string CPUId = GetProcessorID();
            // For CPU id "0123456789ABCDEF" and volume serial "XYZ", this gives "DEF" + "1234" +
            // "XYZ" + "4567". Ids shorter than 13 characters make Substring throw.
            return CPUId.Substring(13) + CPUId.Substring(1, 4) + volumeSerial + CPUId.Substring(4, 4);
        }
        #endregion

        public override bool isPluggedIn
        {
            get
            {
                return true;
            }
        }

        public override void CheckPluggedIn()
        {
        }

        public override bool HasWarnings
        {
            get { return false; }
        }

        public override string Warnings
        {
            get { return ""; }
        }

        public override bool SupportsSilentMode
        {
            get { return false; }
        }

        public override void OpenChannel()
        {
        }

        public override void Close()
        {
        }

        public override string[] PossibleBitrates
        {
            get { return new string[0]; }
        }

        public override bool SupportsCanFD
        {
            get { return false; }
        }

        public override string[] PossibleCanFdNominalBitrates
        {
            get { return new string[]{}; }
        }

        public override string[] PossibleCanFdDataBitrates
        {
            get { return new string[]{}; }
        }

        public override string[] GetPossibleSamplingPoints(string BitRateString)
        {
            return new string[0]; 
        }

#region IDisposable Implementation - cleanup unmanaged and managed resources.
        private bool _disposed = false;
        /// <summary>
        /// The _disposed guard means a repeated Dispose neither signals the worker again nor
        /// reaches the base class twice.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            Trace.WriteLine("LoadLogFileDevice::Dispose(" + disposing + ")");
            // Dont dispose if it was already disposed
            if (this._disposed)
            {
                return;
            }

            // This signals the worker to stop but does not wait for it, so the thread may still be
            // reading when Dispose returns.
            StopListening();

            Close();

            // Put a true on disposed, because we're disposed.
            _disposed = true;

            // Base class has the correct call back
            base.Dispose(disposing);

        } // Dispose(bool disposing)

        public override void RequireChipStateEvent()
        {
        }

        private int m_threadsRunning;
        public override int ThreadsRunning
        {
            get { return m_threadsRunning; }
        }
        #endregion
    }
}
