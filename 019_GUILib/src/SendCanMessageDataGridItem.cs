/*
 * Wraps a CAN message that is to be sent, so a data grid can edit it either as raw bytes or as
 * database signals. Data0 to Data7 expose the bytes of CanData as separate properties.
 * CreateSignalList builds one signal item for each database signal of the current id and channel,
 * and hooks each one's change event. When a signal changes, the handler encodes the signals into a
 * fresh buffer of Dlc bytes and copies it into CanData; UpdateData works the other way and decodes
 * CanData into the signal items. In both directions the multiplexor signal is read first, and a
 * multiplexed signal takes part only when its MultiplexorValue equals the multiplexor's parsed
 * value.
 */
using System;
using System.Collections.Generic;
using CANLib;
using DBCReader;
using CanCommon;
using System.ComponentModel;

namespace GUILib
{
    class SendCanMessageDataGridItem : CANLib.SendCanMessage
    {
        private BindingList<SendCanSignalDataGridItem> _signalList;
        private string _buttonText;
        public String ButtonText
        {
            get { return _buttonText; }
            set { _buttonText = value; }
        }

        /// <summary>
        /// Data0 to Data7 read and write CanData directly, so editing a byte column does not update
        /// the signal items until UpdateData is called.
        /// </summary>
        public byte Data0
        {
            get { return CanData[0]; }
            set { CanData[0]=value; }
        }

        public byte Data1
        {
            get { return CanData[1]; }
            set { CanData[1]=value; }
        }

        public byte Data2
        {
            get { return CanData[2]; }
            set { CanData[2]=value; }
        }

        public byte Data3
        {
            get { return CanData[3]; }
            set { CanData[3]=value; }
        }

        public byte Data4
        {
            get { return CanData[4]; }
            set { CanData[4]=value; }
        }

        public byte Data5
        {
            get { return CanData[5]; }
            set { CanData[5]=value; }
        }

        public byte Data6
        {
            get { return CanData[6]; }
            set { CanData[6]=value; }
        }

        public byte Data7
        {
            get { return CanData[7]; }
            set { CanData[7]=value; }
        }

        /// <summary>
        /// Uses a J1939 protocol engine when none is given. The id and channel are set before
        /// CreateSignalList because that method looks signals up by both.
        /// </summary>
        public SendCanMessageDataGridItem():
            base(new J1939.J1939ProtocolEngine())
        {
            CanId_32bit = 0;
            SoftwareChannel = 0;
            CreateSignalList();
            ButtonText = "Send";
            Intervall = 0;
        }

        public SendCanMessageDataGridItem(IProtocolEngine iProtocolEngine) :
            base(iProtocolEngine)
        {
            CanId_32bit = 0;
            SoftwareChannel = 0;
            CreateSignalList();
            ButtonText = "Send";
            Intervall = 0;
        }

        /// <summary>
        /// Runs only the base constructor, so SignalList stays null and ButtonText unset until they
        /// are assigned or CreateSignalList is called.
        /// </summary>
        public SendCanMessageDataGridItem(DBCMessage org, IProtocolEngine iProtocolEngine)
            : base(iProtocolEngine)
        {
        }
           

        public override uint CanId_29bit
        {
            get
            {
                return base.CanId_29bit;
            }
            set
            {
                base.CanId_29bit = value; ;
            }
        }

        public override int SoftwareChannel
        {
            get
            {
                return base.SoftwareChannel;
            }
            set
            {
                base.SoftwareChannel = value;
            }
        }

        public override bool isExtended
        {
            get
            {
                return base.isExtended;
            }

            set
            {
                base.isExtended = value;
            }
        }

        public override bool isFDFormatindicator
        {
            get
            {
                return base.isFDFormatindicator;
            }

            set
            {
                base.isFDFormatindicator = value;
            }
        }

        public override bool isBitRateSwitch
        {
            get
            {
                return base.isBitRateSwitch;
            }

            set
            {
                base.isBitRateSwitch = value;
            }
        }

        

        /// <summary>
        /// Replacing the list directly does not subscribe its items to the change handler; items
        /// created through CreateSignalList are subscribed.
        /// </summary>
        public BindingList<SendCanSignalDataGridItem> SignalList
        {
            get
            {
                return _signalList;
            }

            set
            {
                _signalList=value;
            }
        }

        /// <summary>
        /// Builds a new list, discarding the previous one, so it must be called again after
        /// CanId_32bit or SoftwareChannel changes to match the new message.
        /// </summary>
        public void CreateSignalList()
        {
            _signalList = new BindingList<SendCanSignalDataGridItem>();

            for (int i = 0; i < DataBasesManager.Instance.GetSignalCount(CanId_32bit, SoftwareChannel); i++)
            {
                
                SendCanSignalDataGridItem dataGridItem = 
                    new SendCanSignalDataGridItem(DataBasesManager.Instance.GetSignal(CanId_32bit, SoftwareChannel, i), Dlc);
                
                // Each signal edit triggers a full re-encode of the message data.
                dataGridItem.SignalDataValueChanged += new SignalDataValueChangedDelegate(signal_SignalDataValueChanged);
                

                _signalList.Add(dataGridItem);
            }
        }

        /// <summary>
        /// Rebuilds the payload from zero so that bytes not covered by any active signal end up 0.
        /// </summary>
        void signal_SignalDataValueChanged()
        {
            byte[] data = new byte[Dlc];
            uint multiplexValue = 0;
            foreach (SendCanSignalDataGridItem item in _signalList)
            {
                if (item.isMultiPlextor)
                {
                    try
                    {
                        // Only the first multiplexor found is used. A value that does not parse as
                        // UInt32 is rethrown as SendGridViewException; with no multiplexor the
                        // value stays 0.
                        multiplexValue = UInt32.Parse(item.PhysValueString);
                        break;
                    }
                    catch(Exception e)
                    {
                        throw new SendGridViewException("Invalid value", e); 
                    }
                }
            }

            foreach (SendCanSignalDataGridItem item in _signalList)
            {
                if (item.isMultiplexed)
                {
                    // Example: multiplexor text "2" writes only multiplexed signals whose
                    // MultiplexorValue is 2, plus every non-multiplexed one.
                    if (item.MultiplexorValue == multiplexValue)
                        item.GetCanData(ref data);
                }
                else
                {
                    item.GetCanData(ref data);
                }
            }

            // Copies Dlc bytes into the start of CanData; any bytes past Dlc keep their earlier
            // values.
            data.CopyTo(this.CanData,0);
        }
           
        public IProtocolEngine ProtocolEngine
        {
            get
            {
                return _iProtocolEngine;
            }
        }

        /// <summary>
        /// Decodes the current CanData into the signal items, the reverse of the change handler.
        /// </summary>
        public void UpdateData()
        {
            uint multiplexValue = 0;
            foreach (SendCanSignalDataGridItem item in _signalList)
            {
                if (item.isMultiPlextor)
                {
                    // The multiplexor is decoded before its text is parsed, so the parse sees the
                    // value now in CanData rather than a stale one.
                    item.UdateData(this.CanData);
                    try
                    {
                        multiplexValue = UInt32.Parse(item.PhysValueString);
                        break;
                    }
                    catch(Exception e)
                    {
                        throw new SendGridViewException("Invalid value", e);
                    }
                }
            }

            // Decodes non-multiplexed signals, plus the multiplexed ones whose MultiplexorValue
            // matches the value just parsed.
            foreach (SendCanSignalDataGridItem item in _signalList)
            {
                if (item.isMultiplexed)
                {
                    if (item.MultiplexorValue == multiplexValue)
                        item.UdateData(this.CanData);
                }
                else
                {
                    item.UdateData(this.CanData);
                }
            }
        }
    }
}
