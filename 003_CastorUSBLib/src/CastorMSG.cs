/*
 * Bit flags OR-ed into canWrite's flag argument and masked out of received frame flags.
 */
namespace CastorUSBLib
{
	internal class CastorMSG
	{
		public const int canMSG_RTR_FLG = 4;
		public const int canMSG_STANDARD_IDENTIFIER_FLG = 1;
		public const int canMSG_EXTENDED_IDENTIFIER_FLG = 2;
		public const int canMSG_TX_ACKNOWLEDGE_FLG = 8;
	}
}
