/*
 * Writes the decoded signals of one CAN message to its own CSV file. The constructor builds one
 * DataPresenterPhysical per signal from the database's signal definitions. It then opens a file
 * with an unused name, writes a header describing every signal and logs the first frame.
 * LogMessage appends later frames and CloseFile ends the file. Header rows and value rows share
 * the signal position, written in hex, so each value row can be matched to its header row.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using DBCReader;
using CanCommon;
using CANLib;
using System.IO;
using System.Globalization;
using NSDataPresenter;

namespace DBCMessageLogger
{
    internal class DBCMsgSignalWriter
    {
        private static void      AddText(FileStream fs, string value) 
        {
            // GetBytes emits no byte-order mark; the constructor flag only affects the encoding's
            // preamble, so the file gets none.
            byte[] info = new UTF8Encoding(true).GetBytes(value);
            fs.Write(info, 0, info.Length);
        }
        private void             WriteHeader(CanMessageData inValue, DataBasesManager dbcContainer)
        {
            CCanMessageObject msgObj    = dbcContainer.GetMessageFromMessageList(inValue.CanId_32bit, inValue.SoftwareChannel);

            AddText(_fileStream, "Started " + DateTime.Now.ToString(CultureInfo.InvariantCulture) + "\r\n");
            // One bracketed row per signal: name, decimal ID, hex position, unit and quoted
            // comment; for example, the eleventh signal gets position "a".
            for(int i = 0; i < msgObj.getSignalCount(); i++)
            {
                StringBuilder text  = new StringBuilder();
                text.Append("[");
                text.Append(msgObj.SIGNALOBJLIST[i].strSignalName);
                text.Append(",");
                text.Append(inValue.CanId_32bit.ToString());
                text.Append(",");
                text.Append(Convert.ToString(i, 16));
                text.Append(",");
                text.Append(msgObj.SIGNALOBJLIST[i].strUnit);
                text.Append(", \"");
                text.Append(msgObj.SIGNALOBJLIST[i].strSignalComment);
                text.Append("\"]\r\n");
                AddText(_fileStream, text.ToString());
            }
        }
        private void             WriteSingalValues    (CanMessageData inValue, DataBasesManager dbcContainer)
        {
            CCanMessageObject msgObj = dbcContainer.GetMessageFromMessageList(inValue.CanId_32bit, inValue.SoftwareChannel);

            // Each row is time;decimal ID;hex position;physical value;channel, with invariant
            // culture so numbers format the same on every machine.
            for (int i = 0; i < msgObj.getSignalCount(); i++)
            {
                StringBuilder text  = new StringBuilder();
                text.Append(inValue.Time.ToString(CultureInfo.InvariantCulture));
                text.Append(";");
                text.Append(inValue.CanId_32bit.ToString());
                text.Append(";");
                text.Append(Convert.ToString(i, 16));
                text.Append(";");
                // _valueCalculator[i] was configured from the same signal position in the
                // constructor, so this loop relies on getSignalCount matching the count used
                // there.
                text.Append(_valueCalculator[i].GetDataPresentated(inValue.CanData, CultureInfo.InvariantCulture));
                text.Append(";");
                text.Append(inValue.SoftwareChannel.ToString());
                text.Append("\r\n");
                AddText(_fileStream, text.ToString());
            }
        }
        private void             CreateOpenNewFile(string fileDir, CanMessageData inValue, DataBasesManager dbcContainer)
        {
            int     i = 0;
            string  fullPath;
            CCanMessageObject msgObj = dbcContainer.GetMessageFromMessageList(inValue.CanId_32bit, inValue.SoftwareChannel);

            // Names are the decimal ID, message name and a counter: ID 256 named Speed gives
            // 256Speed_Nr0.csv, or 256Speed_Nr1.csv if that exists.
            fullPath = fileDir + msgObj.ICANID_32bit.ToString() + msgObj.STRMESSAGE + "_Nr" + i.ToString()+ ".csv";
            while (System.IO.File.Exists(fullPath))
            {
                i++;
                fullPath = fileDir + msgObj.ICANID_32bit.ToString() + msgObj.STRMESSAGE + "_Nr" + i.ToString() + ".csv";
            }
            // The loop has found a name not yet in use, so OpenWrite creates a new file rather
            // than writing over an earlier session's file.
            _fileStream = File.OpenWrite(fullPath);
        }
        /// <summary>
        /// Decoders indexed by signal position, one per signal of the message.
        /// </summary>
        private List<DataPresenterPhysical>   _valueCalculator;
        public   DBCMsgSignalWriter(string fileDir, CanMessageData inValue, DataBasesManager dbcContainer)
        {
            int                 signalCount         = dbcContainer.GetSignalCount (inValue.CanId_32bit, inValue.SoftwareChannel);
            CCanMessageObject   msgObj              = dbcContainer.GetMessageFromMessageList(inValue.CanId_32bit, inValue.SoftwareChannel);

            _valueCalculator = new List<DataPresenterPhysical>();

            // Copies each signal's bit layout and scaling so its decoder can turn the raw data
            // bytes into a physical value.
            for(int i = 0; i < signalCount; i++)
            {
                _valueCalculator.Add(new DataPresenterPhysical());
                _valueCalculator[i].ByteOrder   = msgObj.SIGNALOBJLIST[i].iFormat;
                _valueCalculator[i].DataType    = (DataTypes)msgObj.SIGNALOBJLIST[i].DataType;
                _valueCalculator[i].Factor      = msgObj.SIGNALOBJLIST[i].dFactor;
                _valueCalculator[i].Length      = msgObj.SIGNALOBJLIST[i].iLength;
                _valueCalculator[i].Offset      = msgObj.SIGNALOBJLIST[i].dOffset;
                _valueCalculator[i].Startbit    = msgObj.SIGNALOBJLIST[i].iStartBit;
            }

            // Order matters: the file must be open before anything is written, and the header must
            // come before the first value rows.
            CreateOpenNewFile (fileDir, inValue, dbcContainer);
            WriteHeader       (inValue, dbcContainer);
            WriteSingalValues (inValue, dbcContainer);
        }

        public void              LogMessage(CanMessageData inValue, DataBasesManager dbcContainer)
        {
            WriteSingalValues(inValue, dbcContainer);
        }
        public void              CloseFile()
        {
            _fileStream.Close();
        }
        /// <summary>
        /// Opened once by CreateOpenNewFile and written by every AddText call until CloseFile.
        /// </summary>
        private FileStream       _fileStream;
     } 
}
