/*
 * Routes incoming CAN frames into per-message CSV writers. Each frame whose ID and channel the
 * shared database manager knows goes to one DBCMsgSignalWriter kept per 32-bit ID, created on the
 * first such frame. Nothing is logged until IsActivated is set. DestinationDirectory must be set
 * before the first frame, because each writer takes it as its directory. CloseFiles ends the
 * session, and the next frame then opens a fresh file.
 */
using System;
using System.Linq;
using CANLib;
using System.Collections;
using CanCommon;
using DBCReader;

namespace DBCMessageLogger
{
    public class DBCMessageLogger
    {
        private string                  _destinationDirectory;
        /// <summary>
        /// Maps a 32-bit CAN ID to its DBCMsgSignalWriter; it is also the lock object shared by
        /// LogMessage and CloseFiles, so closing never races with writing.
        /// </summary>
        private Hashtable               _logginMessages;
        private bool                    _isActivated;
        private bool                    _isLoggingAllKnownMessages;
        private DataBasesManager        _dbcContainer;


        public DBCMessageLogger()
        {
            _dbcContainer               = DataBasesManager.Instance;
            _logginMessages             = new Hashtable();
            _isActivated                = false;
            _isLoggingAllKnownMessages  = true;
        }

        public void CloseFiles()
        {
            lock (_logginMessages)
            {
                foreach (DBCMsgSignalWriter writer in _logginMessages.Values)
                {
                    writer.CloseFile();
                }
                // Clearing lets the next frame of an ID create a new writer, which picks the next
                // unused file number instead of reopening the closed file.
                _logginMessages.Clear();
            }
        }

        public void LogMessage(CanMessageData inValue)
        {
            lock (_logginMessages)
            {
                if (_isActivated && _dbcContainer.Contains(inValue.CanId_32bit, inValue.SoftwareChannel))
                {
                    // Writers are keyed by the 32-bit ID alone, so frames with the same ID from
                    // different channels share one writer.
                    if (_logginMessages.ContainsKey(inValue.CanId_32bit))
                    {
                        ((DBCMsgSignalWriter)_logginMessages[inValue.CanId_32bit]).LogMessage(inValue, _dbcContainer);
                    }
                    else
                    {
                        // The writer's constructor already writes the header and this frame's
                        // values, so the frame is not logged a second time here.
                        _logginMessages.Add(inValue.CanId_32bit, new DBCMsgSignalWriter(_destinationDirectory + "\\", inValue, _dbcContainer));
                    }
                }
            }
        }
        public string DestinationDirectory
        {
            get { return _destinationDirectory; }
            set { _destinationDirectory = value; }
        }
        public bool IsActivated 
        {
            get { return _isActivated; }
            set { _isActivated = value; }
        }
        public bool IsLoggingAllKnownMessages 
        {
            get { return _isLoggingAllKnownMessages; }
            set { _isLoggingAllKnownMessages = value; }
        }
    }
}
