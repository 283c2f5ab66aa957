/*
 * Driver bit-rate codes that GetCastorUSBSpeedConstraint maps to and from bit-rate strings for
 * canSetBitRate.
 */
namespace CastorUSBLib
{
	public sealed class CastorUSBBaud
	{
		public const int BAUD_1M = 1;
		public const int BAUD_500K = 3;
		public const int BAUD_250K = 4;
		public const int BAUD_125K = 5;
		public const int BAUD_50K = 7;
	}
}
