namespace Fenlerio.UsbKit
{
	/// <summary>
	/// Full scale of the photodiode monitor input; saved as "low" (500 µA, the default) and
	/// "high" (5 mA).
	/// </summary>
	public enum PLD12K5CHPDRange
	{
		PDRange500uA,
		PDRange5mA
	}
}
