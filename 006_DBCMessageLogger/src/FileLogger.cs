/*
 * Writes CAN traffic through the native logging wrapper. Each frame can be preceded by a comment
 * that names the message and lists its signal values decoded with the CAN database. LogMessage
 * holds a process-wide mutex while it emits the optional comment and then an error-frame or
 * data-frame record to the log selected by the settings' handle. GetDatabaseText builds that
 * comment, and every text passed to the native comment call ends with a NUL.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading;
using LogWrapper;
using CANLib;
using DBCReader;
using CanCommon;
using ConfXMLFileDef;
using NSDataPresenter;

namespace DBCMessageLogger
{
    public class FileLogger
    {
        /// <summary>
        /// Static, so all FileLogger instances share it and their LogMessage calls never
        /// interleave.
        /// </summary>
        private static Mutex mutex = new Mutex();
        private DataBasesManager _dbcContainer;

        public FileLogger()
        {
            _dbcContainer = DataBasesManager.Instance;
        }

        public void LogMessage(CanMessageData inData, LoggingSettings _loggingSettings)
        {
            int LoggerHandle = _loggingSettings.Handle;
            mutex.WaitOne();
            try
            {
                // The comment is logged before its frame, so in the output it sits just ahead of
                // the record it describes.
                if(_loggingSettings.UseDatabase)
                {
                    if (_loggingSettings.MessageNamesInClearText || _loggingSettings.SignalsInClearText)
                    {
                        LogWrapper.LogWrapper.CML_LogComment(LoggerHandle, GetDatabaseText(inData, _loggingSettings));
                    }
                }

                if(inData.isErrorFrame)
                {
                    // Error frames carry only time, channel and the FD flag; no ID, DLC or payload
                    // is passed.
                    LogWrapper.LogWrapper.CML_LogErrorFrame(LoggerHandle, inData.Time, (Int16)inData.SoftwareChannel, inData.isFDChannel, 11011001);
                }
                else
                {
                    // The ID passed here is CanId_29bit cast to Int32, together with isExtended,
                    // while the database lookups use CanId_32bit.
                    LogWrapper.LogWrapper.CML_LogCanMessage(LoggerHandle,
                        inData.Time,
                        (Int16)inData.SoftwareChannel,
                        (Int32)inData.CanId_29bit,
                        inData.isExtended,
                        inData.IsTx,
                        inData.isRemoteFrame,
                        (byte)inData.Dlc,
                        inData.CanData,
                        inData.isFDChannel,
                        inData.isFDFormatIndicator,
                        inData.isBitRateSwitch,
                        inData.isFDErrorStateIndicator);
                }
            }
            finally
            {
                // Released on every path, including when the native calls throw.
                mutex.ReleaseMutex();
            }
        }
        public void LogComment(string comment, LoggingSettings _loggingSettings)
        {
            // Comments written here bypass the mutex and may interleave with frames logged from
            // other threads. The native call takes the text with its terminating NUL.
            LogWrapper.LogWrapper.CML_LogComment(_loggingSettings.Handle, (comment + "\0").ToCharArray());
        }
        /// <summary>
        /// Returns the NUL-terminated comment: an Id line when message names are wanted, then one
        /// line per decoded signal. A KeyNotFoundException outside the per-signal handler discards
        /// everything built so far and returns only the terminator.
        /// </summary>
        private char[] GetDatabaseText(CanMessageData inData, LoggingSettings _loggingSettings)
        {
            StringBuilder outString = new StringBuilder();
            bool addSignalDescription;
            try
            {
                CCanMessageObject msgObject = DataBasesManager.Instance.GetMessageFromMessageList(inData.CanId_32bit, inData.SoftwareChannel);
                if (_loggingSettings.MessageNamesInClearText && msgObject != null)
                {
                    outString.Append("\n");
                    outString.Append("// Id: ");
                    // The ID is written in lowercase hex with an 'x' appended for extended frames;
                    // for example, an extended 0x1A0 gives "// Id: 1a0x".
                    outString.Append(((Int32)(inData.CanId_29bit)).ToString("x"));
                    if (inData.isExtended)
                    {
                        outString.Append("x");
                    }
                    // A message no database knows comes back with an empty name.
                    if (msgObject.STRMESSAGE != "")
                    {
                        outString.Append(" Msg Name: ");
                        outString.Append(msgObject.STRMESSAGE);
                    }
                }
                if (_loggingSettings.SignalsInClearText)
                {
                    // One decoder is reused for every signal, so each included signal sets all of
                    // its layout fields before decoding.
                    DataPresenterPhysical _dataConvtere = new DataPresenterPhysical();
                    // When no message object is returned, the loop adds no signal lines.
                    for (Int32 i = 0; msgObject != null && i < msgObject.getSignalCount(); i++)
                    {
                         addSignalDescription = true;
                         // A KeyNotFoundException while handling one signal drops only that
                         // signal's line; the remaining signals are still tried.
                         try
                         {
                            CSignalObject signalToDecode = msgObject.getSignalObjectIndexAt(i);
                            // A multiplexed signal is shown only when its multiplexor, decoded
                            // from the same data, equals its MultiplexorValue. For example, a
                            // signal with value 2 appears only in frames whose multiplexor reads
                            // 2.
                            if (signalToDecode.isMultiplexed)
                            {
                                addSignalDescription = false;
                                DataPresenterPhysical _muxConverter = new DataPresenterPhysical();
                                CSignalObject muxSignal = signalToDecode.MultiplexorSignal;
                                if (signalToDecode.MultiplexorValue == Convert.ToUInt32( _muxConverter.GetDataPresentated(muxSignal, 
                                                                                    inData.CanData, System.Globalization.CultureInfo.InvariantCulture)))
                                {
                                    addSignalDescription = true;
                                }
                            }
                            if (addSignalDescription)
                            {
                                _dataConvtere.ByteOrder = signalToDecode.iFormat;
                                _dataConvtere.DataType = (DataTypes)signalToDecode.DataType;
                                _dataConvtere.Factor = signalToDecode.dFactor;
                                _dataConvtere.Length = signalToDecode.iLength;
                                _dataConvtere.Offset = signalToDecode.dOffset;
                                _dataConvtere.Startbit = signalToDecode.iStartBit;

                                outString.Append("\n");
                                outString.Append("//     ");
                                outString.Append(signalToDecode.strSignalName);
                                outString.Append(" Value: ");
                                outString.Append(_dataConvtere.GetDataPresentated(inData.CanData, System.Globalization.CultureInfo.InvariantCulture));
                                outString.Append(" ");
                                outString.Append(signalToDecode.strUnit);
                            }
                         }
                         catch(KeyNotFoundException)
                         {}
                    }
                }
                // The trailing NUL terminates the text for the native comment call.
                return (outString.ToString() + "\0").ToCharArray();
            }
            catch(KeyNotFoundException)
            {}
            return "\0".ToCharArray();
        }        
    }
}
