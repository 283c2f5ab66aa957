namespace Fenlerio.UsbKit
{
	/// <summary>
	/// Class for defining a temperature/resistance pair used in sensor definition
	/// </summary>
	public class RTPair
	{

		/// <summary>
		/// Resistance value of the defined pair
		/// </summary>
		public double Resistance;

		/// <summary>
		/// Temperature value of the defined pair in Celcius units
		/// </summary>
		public double Temperature;
		
		/// <summary>
		/// A default pair is (0 Ω, 0 °C); fitting with defaults fails because the log of 0
		/// resistance is not finite.
		/// </summary>
		public RTPair()
		{
			this.Resistance = 0;
			this.Temperature = 0;
		}

		/// <summary>
		/// Resistance comes first and temperature second, which is the reverse of the usual
		/// temperature/resistance wording.
		/// </summary>
		public RTPair(double res, double temp)
		{
			this.Resistance = res;
			this.Temperature = temp;
		}

	}
}
