/*
 * Holds the driver's settings as public fields, along with copying and the range checks that
 * ParseXMLToConfig runs after loading XML. The limits in MaxSetpoint depend on Feedback and
 * PDRange, so the setpoint and trimpot checks rest on those two fields.
 */
namespace Fenlerio.UsbKit
{
	using System;

	public class PLD12K5CHConfig
	{
		#region Contructors

		public PLD12K5CHConfig(PLD12K5CHConfig Src)
		{
			// Copies every field from Src through CopyTo.
			Src.CopyTo(this);
		}

		public PLD12K5CHConfig()
		{
			Feedback = LaserFeedbackModeEnum.LaserModeCurrent;
			PDRange = PLD12K5CHPDRange.PDRange500uA;
			PDTransferFunction = 1.0;
			Trimpot = 0.0;
			Setpoint = 0.0;
			Enable = false;
			// ComputePower is not set here and keeps its default of false.
			IgnoreTempLimit = true;
		}
		#endregion

		#region Data Members

		public double Setpoint;
		public LaserFeedbackModeEnum Feedback;
		public PLD12K5CHPDRange PDRange;
		public bool ComputePower;
		public double PDTransferFunction;
		public bool Enable;
		public bool IgnoreTempLimit;
		public double Trimpot;
		#endregion

		#region Public Methods
		public void CopyTo(PLD12K5CHConfig Target)
		{
			Target.Setpoint = Setpoint;
			Target.Feedback = Feedback;
			Target.PDRange = PDRange;
			Target.ComputePower = ComputePower;
			Target.PDTransferFunction = PDTransferFunction;
			Target.Enable = Enable;
			Target.IgnoreTempLimit = IgnoreTempLimit;
			Target.Trimpot = Trimpot;
		}

		#endregion

		#region Non-Public Methods

		/// <summary>
		/// Returns 12.5 in current mode; otherwise 5000 on the 5 mA range and 500 on any other
		/// range.
		/// </summary>
		public double MaxSetpoint
		{
			get
			{
				if (Feedback == LaserFeedbackModeEnum.LaserModeCurrent)
					return 12.5;
				double val = 0.0;

				if (PDRange == PLD12K5CHPDRange.PDRange5mA)
					val = 5000.0;
				else
					val = 500.0;

				return Math.Round(val, 3);
			}
		}

		public bool IsSetpointValid()
		{

			if (Setpoint > MaxSetpoint)
				return false;

			// Setpoint must lie in [Trimpot, MaxSetpoint]; with Trimpot 1, a Setpoint of 0.5
			// fails.
			if (Setpoint < Trimpot)
					return false;

			return true;
		}

		public bool IsTrimpotValid()
		{

			if (Trimpot > MaxSetpoint)
				return false;

			if (Trimpot < 0.0)
				return false;


			return true;

		}

		/// <summary>
		/// In power feedback mode, a zero value of PDTransferFunction is an  error
		/// </summary>
		/// <returns></returns>
		public bool IsPDTransferFunctionValid()
		{
			// Power mode needs a factor above zero; other modes accept zero but reject negatives.
			if (Feedback == LaserFeedbackModeEnum.LaserModePower)
			{
				if (PDTransferFunction <= 0)
					return false;
			}
			else if (PDTransferFunction < 0.0)
				return false;

			return true;
		}

		#endregion
	}
}
