/*
 * Reads the fields of a 29-bit J1939 identifier with shifts and masks, sorts it into PDU1 or PDU2
 * by its PDU format byte, and builds the 64-bit session keys the protocol engine looks up
 * transfers by. The layout used is: bits 0-7 source address, 8-15 PDU specific, 16-23 PDU format,
 * 24 data page, 25 extended data page, 26-28 priority.
 */
using System;
using CANLib;


namespace J1939
{
    public class J1939ProtocolLayer : ICanFrameProtocolLayer
    {
        public uint CanId_32_PrimaryDBCTranslation(uint canId_32bit)
        {
            // Clears priority bits 26-28 so frames that differ only in priority map to one
            // identifier: 0x18FEF100 gives 0x00FEF100.
            return canId_32bit & 0xE3FFFFFF;
        }

        public uint CanId_32_SecondaryDBCTranslation(uint canId_32bit)
        {
            // Also clears priority, then sets the source address to 0xFE, and for PDU1 the
            // destination as well: 0x18EA00F9 gives 0x00EAFEFE, and 0x18FEF100 gives 0x00FEF1FE.
            uint processedId;

            if (IsPDU1Format(canId_32bit) == true)
            {
                processedId = (uint)((canId_32bit & 0xE3FF0000) | 0xFE00 | 0xFE);
            }
            else
            {
                processedId = (uint)((canId_32bit & 0xE3FFFF00) | 0xFE);
            }
            return processedId;
        }
	
		public uint GetP(uint canId_32bit)
		{
			return (uint)((canId_32bit >> 26) & 0x7);
		}


        public uint GetPF(uint canId_32bit)
        {
            return GetPDUFormat(canId_32bit);
        }


		public byte GetSA(uint canId_32bit)
		{
			return (GetSourceAddress(canId_32bit));
		}


		public byte GetDA(uint canId_32bit)
		{
			return (GetPDUSpecific(canId_32bit));
		}


		public uint GetPS(uint canId_32bit)
		{
			return GetPDUSpecific(canId_32bit);
		}


		public uint GetDP(uint canId_32bit)
		{
			return (uint)((canId_32bit >> 24) & 0x1);
		}


		public uint GetEDP(uint canId_32bit)
		{
			return (uint)((canId_32bit >> 25) & 0x1);
		}


        public byte GetPDUSpecific(uint canId_32bit)
        {
            return (byte)((canId_32bit >> 8) & 0xFF);
        }


        public byte GetPDUFormat(uint canId_32bit)
        {
            return (byte)((canId_32bit >> 16) & 0xFF);
        }


        public byte GetSourceAddress(uint canId_32bit)
        {
            return (byte)(canId_32bit & 0xFF);
        }

      

        /// <summary>
        /// A PDU format below 240 means PDU1, whose PDU specific byte is a destination address;
        /// IsPDU2Format and IsBroadcast return the exact opposite.
        /// </summary>
        public bool IsPDU1Format(uint canId_32bit)
        {
            if (GetPDUFormat(canId_32bit) < 240)
            {
                return true;
            }
            else
            {
                return false;
            }
        }


        public bool IsPDU2Format(uint canId_32bit)
        {
            if (GetPDUFormat(canId_32bit) >= 240)
            {
                return true;
            }
            else
            {
                return false;
            }
        }


        public bool IsGlobalDestinationAddress(uint canId_32bit)
        {
            if (GetPDUSpecific(canId_32bit) == 255)
            {
                return true;
            }
            else
            {
                return false;
            }
        }


        public bool IsBroadcast(uint canId_32bit)
        {
            if (GetPDUFormat(canId_32bit) >= 240)
            {
                return true;
            }
            else
            {
                return false;
            }
        }


        /// <summary>
        /// Puts the address in bits 0-7 and the software channel from bit 32. Bit 58 marks
        /// broadcast, bit 57 request-to-send and bit 59 transmitted frames, so one address on one
        /// channel gets separate keys per protocol and direction. Source 0x21 on channel 2,
        /// received, gives (1&lt;&lt;58)|(2&lt;&lt;32)|0x21. MultiPackageSession's key properties
        /// compute the same values and must stay in step.
        /// </summary>
        public Int64 GetKeyBAM(uint canId_32bit, int softwareChannel, bool tx_true)
        {
            Int64 broadcastType = ((Int64)(0x1) << 58);
            if(tx_true)
            {
                broadcastType |= ((Int64)(0x1) << 59);
            }
            return (((Int64)(GetSA(canId_32bit))) | (((Int64)softwareChannel) << (sizeof(UInt32) * 8))) | broadcastType;
        }


        public Int64 GetKeyCMDT_SA(uint canId_32bit, int softwareChannel, bool tx_true)
        {
            Int64 broadcastType = ((Int64)(0x1) << 57);
            if (tx_true)
            {
                broadcastType |= ((Int64)(0x1) << 59);
            }
            return (((Int64)(GetSA(canId_32bit))) | (((Int64)softwareChannel) << (sizeof(UInt32) * 8))) | broadcastType;
        }


        /// <summary>
        /// Same as GetKeyCMDT_SA but uses the destination address, for frames sent back toward a
        /// transfer's originator.
        /// </summary>
        public Int64 GetKeyCMDT_DA(uint canId_32bit, int softwareChannel, bool tx_true)
        {
            Int64 broadcastType = ((Int64)(0x1) << 57);
            if (tx_true)
            {
                broadcastType |= ((Int64)(0x1) << 59);
            }
            return (((Int64)(GetDA(canId_32bit))) | (((Int64)softwareChannel) << (sizeof(UInt32) * 8))) | broadcastType;
        }


        /// <summary>
        /// For PDU2 the PDU specific byte is part of the PGN, while for PDU1 it is a destination
        /// address and is zeroed; both keep the two page bits. 0x18FEF100 gives 0xFEF1, and
        /// 0x18EA00F9 gives 0xEA00.
        /// </summary>
        public uint GetPGN(uint canId_32bit)
        {
            if (IsPDU2Format(canId_32bit) == true)
            {
                return (uint)((canId_32bit >> 8) & 0x3FFFF);
            }
            else
            {
                return (uint)((canId_32bit >> 8) & 0x3FF00);
            }
        }
    }
}
