/*
 * Turns one received CAN frame into a short CANopen description, or into an empty string when the
 * frame is not recognised. GetInterpretation drops error and remote frames, then sorts the rest by
 * COB-ID, with the seven node-id bits masked off, and by DLC, and passes each frame to one
 * formatter per service. The two SDO formatters share helpers that append the index and sub-index,
 * a 32-bit value or an abort-code text to the same StringBuilder. No state is kept between calls,
 * so each frame is decoded on its own.
 */
using CANLib;
using System;
using System.Linq;
using System.Text;

namespace CANopenLibrary
{
    public class CANopenInterpretation : IProtocolInterpretation
    {
        /// <summary>
        /// The tests run in order and the first match returns. A frame that matches none of them,
        /// or is an error or remote frame, yields string.Empty, so callers can treat an empty
        /// result as "not CANopen".
        /// </summary>
        public string GetInterpretation(CanMessageData canData)
        {
            if ((canData.isErrorFrame == false) && (canData.isRemoteFrame == false))
            {
                //NMT boot up
                if (((canData.CanId_32bit & 0xFFFFFF80) == 0x700) && (canData.Dlc == 1))
                {
                    // Masking with 0xFFFFFF80 clears the seven node-id bits. For example 0x70A
                    // becomes 0x700, so a one-byte frame from any node on 0x701–0x77F arrives
                    // here.
                    return CANopenNodeStatus(canData);
                }

                //LSS 
                if (((canData.CanId_32bit == 0x7E5) || (canData.CanId_32bit == 0x7E4)) && (canData.Dlc == 8))
                {
                    // These ids are matched exactly rather than masked. 0x7E4 and 0x7E5 mask to
                    // 0x780, so the boot-up test above never takes them.
                    return LSSCommand(canData);
                }

                //SDO request
                if (((canData.CanId_32bit & 0xFFFFFF80) == 0x600) && (canData.Dlc == 8))
                {
                    return SDORequest(canData);
                }

                //SDO response
                if (((canData.CanId_32bit & 0xFFFFFF80) == 0x580) && (canData.Dlc == 8))
                {
                    return SDOReply(canData);
                }

                //EMCY
                if ((canData.CanId_32bit & 0xFFFFFF80) == 0x80)
                {
                    // This test checks no DLC, so any frame on 0x80–0xFF matches. Id 0x80 gives
                    // node id 0, which EMCY turns into an empty string.
                    return EMCY(canData);
                }

                //NMT commando
                if ((canData.CanId_32bit == 0x00) && canData.Dlc == 2)
                {
                    // Only a two-byte frame on id 0 qualifies. Byte 0 holds the command and byte 1
                    // holds the target node.
                    return NMTcommando(canData);
                }
            }

            return string.Empty;
        }

        /// <summary>
        /// Only the direction is reported. The eight payload bytes are not decoded.
        /// </summary>
        private string LSSCommand(CanMessageData canData)
        {
            StringBuilder sb = new StringBuilder();

            // Only ids 0x7E4 and 0x7E5 reach this method, so one of the two branches always
            // applies: the master requests on 0x7E5, the slaves respond on 0x7E4.
            if (canData.CanId_32bit == 0x7E5)
            {
                sb.Append("LSS request");
            }
            else if (canData.CanId_32bit == 0x7E4)
            {
                sb.Append("LSS responce");
            }

            return sb.ToString();
        }

        private string EMCY(CanMessageData canData)
        {
            StringBuilder sb = new StringBuilder();
            // The node id is the low seven bits of the id, so 0x85 gives "EMCY nodeid: 0x5". A
            // frame on 0x80 itself stops here with an empty result.
            uint nodeId = canData.CanId_32bit & 0x7F;

            if (nodeId == 0)
            {
                return string.Empty;
            }

            sb.Append("EMCY nodeid: 0x");
            sb.Append(nodeId.ToString("X").ToUpper());

            return sb.ToString();
        }

        private string NMTcommando(CanMessageData canData)
        {
            StringBuilder sb = new StringBuilder();
            // Byte 1 is the target node, and 0 addresses every node. For example, data {0x81,
            // 0x05} gives "NMT request set node: 0x5 Reset node", while {0x01, 0x00} gives "NMT
            // request set all Operational".
            uint cobId = canData.CanData[1];

            sb.Append("NMT request set ");
            if (cobId == 0)
            {
                sb.Append("all");
            }
            else
            {
                sb.Append("node: 0x");
                sb.Append(Convert.ToString(cobId, 16).ToUpper());
            }

            // The command byte is compared exactly. Any value outside the five listed ones appends
            // " Unknown" after the target.
            if (canData.CanData[0] == 0x01)
            {
                sb.Append(" Operational");
            }
            else if (canData.CanData[0] == 0x02)
            {
                sb.Append(" Stopped");
            }
            else if (canData.CanData[0] == 0x80)
            {
                sb.Append(" Pre-operational");
            }
            else if (canData.CanData[0] == 0x81)
            {
                sb.Append(" Reset node");
            }
            else if (canData.CanData[0] == 0x82)
            {
                sb.Append(" Reset communication");
            }
            else
            {
                sb.Append(" Unknown");
            }

            return sb.ToString();
        }

        /// <summary>
        /// The top three bits of byte 0 choose the label. Each test uses the same mask, so at most
        /// one matches. Byte 0 with 0xE0 in those bits matches none and leaves just "Node: 0x..,
        /// SDO ". For example, 0x23 &amp; 0xE0 = 0x20 selects a download request with index and
        /// value.
        /// </summary>
        private string SDORequest(CanMessageData canData)
        {
            StringBuilder sb = new StringBuilder();

            //node id
            sb.Append("Node: 0x");
            // The node id is printed in hex without leading zeros, so node 5 on id 0x605 shows as
            // "0x5".
            sb.Append(Convert.ToString(canData.CanId_32bit & 0x7F, 16).ToUpper());
            sb.Append(", SDO ");

            //download request
            if ((canData.CanData[0] & 0xE0) == 0x20)
            {
                sb.Append("download request ");
                GetIndexSubIndex(sb, canData);
                // The value is always read from all four bytes 4–7, whatever the size bits in byte
                // 0 say.
                GetData(sb, canData);
            }

            //upload request
            if ((canData.CanData[0] & 0xE0) == 0x40)
            {
                sb.Append("upload request ");
                GetIndexSubIndex(sb, canData);
            }

            //downloa segement request
            if ((canData.CanData[0] & 0xE0) == 0x0)
            {
                sb.Append("download segment request ");
            }

            //uploas segment request
            if ((canData.CanData[0] & 0xE0) == 0x60)
            {
                sb.Append("upload segment request ");
            }

            //abort transfer request
            if ((canData.CanData[0] & 0xE0) == 0x80)
            {
                // No label is written here. The helper appends " abort: " and the code text
                // straight after "SDO ".
                GetAbortCodeDescription(sb, canData);
            }

            //block download request
            if ((canData.CanData[0] & 0xE0) == 0xC0)
            {
                sb.Append("block download request ");
                GetIndexSubIndex(sb, canData);
            }

            //block upload request
            if ((canData.CanData[0] & 0xE0) == 0xA0)
            {
                sb.Append("block upload request ");
                GetIndexSubIndex(sb, canData);
            }


            return sb.ToString();
        }

        private void GetIndexSubIndex(StringBuilder sb, CanMessageData canData)
        {
            // The index is little-endian: byte 2 is the high byte and byte 1 the low byte. Byte 3
            // is the sub-index. Bytes 0x17, 0x10, 0x00 print as "[0x1017,0]".
            ushort index = canData.CanData[2];
            index = (ushort)(index << 8);
            index = (ushort)(index | canData.CanData[1]);

            sb.Append("[0x");
            sb.Append(Convert.ToString(index, 16).ToUpper());
            sb.Append(",");
            sb.Append(Convert.ToString(canData.CanData[3], 16).ToUpper());
            sb.Append("]");
        }

        /// <summary>
        /// The same bit test is used as for requests, but the server specifiers map differently.
        /// 0x60 is a download response, and 0x40 is an upload response, which alone appends the
        /// value. So 0x43 yields "upload response [index] Value: 0x...".
        /// </summary>
        private string SDOReply(CanMessageData canData)
        {
            StringBuilder sb = new StringBuilder();

            //node id
            sb.Append("Node: 0x");
            sb.Append(Convert.ToString(canData.CanId_32bit & 0x7F, 16).ToUpper());
            sb.Append(", SDO ");

            //download response
            if ((canData.CanData[0] & 0xE0) == 0x60)
            {
                sb.Append("download response ");
                GetIndexSubIndex(sb, canData);
            }

            //upload response
            if ((canData.CanData[0] & 0xE0) == 0x40)
            {
                sb.Append("upload response ");
                GetIndexSubIndex(sb, canData);
                GetData(sb, canData);
            }

            //download segment response
            if ((canData.CanData[0] & 0xE0) == 0x20)
            {
                sb.Append("download segment response ");
            }

            //uploas segment response
            if ((canData.CanData[0] & 0xE0) == 0x0)
            {
                sb.Append("upload segment response ");
            }

            //block download  response
            if ((canData.CanData[0] & 0xE0) == 0xA0)
            {
                sb.Append("block download response ");
                GetIndexSubIndex(sb, canData);
            }

            //block upload response
            if ((canData.CanData[0] & 0xE0) == 0xC0)
            {
                sb.Append("block upload response ");
                GetIndexSubIndex(sb, canData);
            }

            //abort transfer response
            if ((canData.CanData[0] & 0xE0) == 0x80)
            {
                GetAbortCodeDescription(sb, canData);
            }

            return sb.ToString();
        }

        /// <summary>
        /// The four data bytes are assembled little-endian, with byte 7 as the most significant.
        /// Bytes 4–7 = 0x34, 0x12, 0x00, 0x00 give " Value: 0x1234".
        /// </summary>
        private void GetData(StringBuilder sb, CanMessageData canData)
        {
            uint value = 0;
            value = canData.CanData[7];
            value = value << 8;
            value = value | canData.CanData[6];
            value = value << 8;
            value = value | canData.CanData[5];
            value = value << 8;
            value = value | canData.CanData[4];

            sb.Append(" Value: 0x");
            sb.Append(Convert.ToString(value, 16).ToUpper());
        }

        private void GetAbortCodeDescription(StringBuilder sb, CanMessageData canData)
        {
            sb.Append(" abort: ");
            // The code is built little-endian into an int. Bytes 4–7 = 00 00 02 06 give
            // 0x06020000, "Object does not exist in the object dictionary." If byte 7 is 0x80 or
            // above the result is negative and matches no entry. A code that matches nothing
            // leaves only " abort: " in the text.
            int val = ((canData.CanData[7] << 8 | canData.CanData[6]) << 8 | canData.CanData[5]) << 8 | canData.CanData[4];
            if (val == 0x05030000) { sb.Append("Toggle bit not alternated."); }
            if (val == 0x05040000) { sb.Append("SDO protocol timed out."); }
            if (val == 0x05040001) { sb.Append("Client/server command specifier not valid or unknown."); }
            if (val == 0x05040002) { sb.Append("Invalid block size (block mode only)."); }
            if (val == 0x05040003) { sb.Append("Invalid sequence number (block mode only)."); }
            if (val == 0x05040004) { sb.Append("CRC error (block mode only)."); }
            if (val == 0x05040005) { sb.Append("Out of memory."); }
            if (val == 0x06010000) { sb.Append("Unsupported access to an object."); }
            if (val == 0x06010001) { sb.Append("Attempt to read a write only object."); }
            if (val == 0x06010002) { sb.Append("Attempt to write a read only object."); }
            if (val == 0x06020000) { sb.Append("Object does not exist in the object dictionary."); }
            if (val == 0x06040041) { sb.Append("Object cannot be mapped to the PDO."); }
            if (val == 0x06040042) { sb.Append("The number and length of the objects to be mapped would exceed PDO length."); }
            if (val == 0x06040043) { sb.Append("General parameter incompatibility reason."); }
            if (val == 0x06040047) { sb.Append("General internal incompatibility in the device."); }
            if (val == 0x06060000) { sb.Append("Access failed due to an hardware error."); }
            if (val == 0x06070010) { sb.Append("Data type does not match, length of service parameter does not match"); }
            if (val == 0x06070012) { sb.Append("Data type does not match, length of service parameter too high"); }
            if (val == 0x06070013) { sb.Append("Data type does not match, length of service parameter too low"); }
            if (val == 0x06090011) { sb.Append("Sub-index does not exist."); }
            if (val == 0x06090030) { sb.Append("Invalid value for parameter (download only)."); }
            if (val == 0x06090031) { sb.Append("Value of parameter written too high (upload only)."); }
            if (val == 0x06090032) { sb.Append("Value of parameter written too low (upload only)."); }
            if (val == 0x06090036) { sb.Append("Maximum value is less than minimum value."); }
            if (val == 0x060A0023) { sb.Append("Resource not available: SDO connection"); }
            if (val == 0x08000000) { sb.Append("General error"); }
            if (val == 0x08000020) { sb.Append("Data cannot be transferred or stored to the application."); }
            if (val == 0x08000021) { sb.Append("Data cannot be transferred or stored to the application because of local control."); }
            if (val == 0x08000022) { sb.Append("Data cannot be transferred or stored to the application because of the present device state."); }
            if (val == 0x08000023) { sb.Append("Object dictionary dynamic generation fails or no object dictionary is present (e.g. object dictionary is generated from file and generation fails because of an file error)."); }
            if (val == 0x08000024) { sb.Append("No data available"); }
        }

        private string CANopenNodeStatus(CanMessageData canData)
        {
            StringBuilder sb = new StringBuilder();

            // The node id again comes from the low seven bits. A frame on 0x70A reports "Node:
            // 0xA".
            uint nodeId = canData.CanId_32bit & 0x7F;

            sb.Append("Node: 0x");
            sb.Append(Convert.ToString(nodeId, 16).ToUpper());

            // Bit 7 of the state byte is masked off, so 0x85 and 0x05 both read as Operational.
            // The values checked are 0 for Boot Up, 5 for Operational, 4 for Stopped and 0x7F for
            // Pre-operational, and anything else is reported as Unknown.
            if ((canData.CanData[0] & 0x7F) == 0)
            {
                sb.Append(" Boot Up");
            }
            else if ((canData.CanData[0] & 0x7F) == 0x05)
            {
                sb.Append(" Operational");
            }
            else if ((canData.CanData[0] & 0x7F) == 0x04)
            {
                sb.Append(" Stopped");
            }
            else if ((canData.CanData[0] & 0x7F) == 0x7F)
            {
                sb.Append(" Pre-operational");
            }
            else
            {
                sb.Append(" Unknown");
            }

            return sb.ToString();
        }
    }
}
