/*
 * Function codes for canIoCtl; OpenChannel uses the silent, transmit-acknowledge and
 * set-timer-scale codes.
 */
namespace CastorUSBLib
{
	public class CastorIOCTL
	{
		public const int canIOCTL_SET_TXACK = 1;
		public const int canDRIVER_SILENT = 2;
		public const int canIOCTL_SET_TIMER_SCALE = 6;
		public const int canIOCTL_GET_TIMER_SCALE = 12;
	}
}
