using NationalInstruments.DAQmx;

namespace Fenlerio.UsbKit
{
	/// <summary>
	/// Describes one logical IO channel. MinPhysical and MaxPhysical hold the voltage range for
	/// analog channels, and the false and true values for digital ones.
	/// </summary>
	public class LResource
	{
		/// <summary>
		/// IO node containing resource data
		/// </summary>
		public PResource IoNode;
		/// <summary>
		/// The type of IO this channel represents.
		/// </summary>
		public IoTypeEnum IoType;
		/// <summary>
		/// The IO function associated with this IO.
		/// </summary>
		public IoFunctionEnum IoFunction;
		/// <summary>
		/// Label used internally by device view
		/// </summary>
		public string Label;
		/// <summary>
		/// Description
		/// </summary>
		public string Description;

		/// <summary>
		/// Terminal configuration the analog input resource should be
		/// reading in
		/// </summary>
		public AITerminalConfiguration AIMode;

		public object MinPhysical;
		public object MaxPhysical;

		public LResource()
		{
			IoNode = null;

			// NOTE: Default to AIs since it's the smallest payload
			CreateAI("(Not Assigned)", "(Not Assigned)", 0.0, 5.0, AITerminalConfiguration.Differential);
		}

		protected void SetLabels(string InLabel, string InDesc, object Min, object Max)
		{
			Label = InLabel;
			Description = InDesc;
			MinPhysical = Min;
			MaxPhysical = Max;
		}

		public void CreateAI(string InLabel, string InDesc, double Min, double Max, AITerminalConfiguration InMode)
		{
			if (InMode == AITerminalConfiguration.Differential)
			{
				this.IoType = IoTypeEnum.IoAnalogInDifferential;
			}
			else
			{
				this.IoType = IoTypeEnum.IoAnalogInSingleEnded;
			}

			this.AIMode = InMode;
			SetLabels(InLabel, InDesc, Min, Max);
		}

		public void CreateAO(string InLabel, string InDesc, double Min, double Max)
		{
			this.IoType = IoTypeEnum.IoAnalogOut;
			SetLabels(InLabel, InDesc, Min, Max);
		}

		public void CreateDI(string InLabel, string InDesc, object FalseValue, object TrueValue)
		{
			this.IoType = IoTypeEnum.IoDigitalIn;
			SetLabels(InLabel, InDesc, FalseValue, TrueValue);
		}

		public void CreateDO(string InLabel, string InDesc, object FalseValue, object TrueValue)
		{
			this.IoType = IoTypeEnum.IoDigitalOut;
			SetLabels(InLabel, InDesc, FalseValue, TrueValue);
		}
	}
}
