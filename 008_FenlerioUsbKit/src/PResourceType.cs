using System;
using NationalInstruments.DAQmx;

namespace Fenlerio.UsbKit
{
	public class PResourceAI : PResource
	{
		protected AnalogSingleChannelReader Reader;

		public PResourceAI(ref LResource Resource, string IoPath)
		{
			// Copy resource path
			ResourcePath = IoPath;

			// Create the task
			m_IoTask = new Task();

			// Create the channel
			AITerminalConfiguration Term = (Resource.IoType == IoTypeEnum.IoAnalogInSingleEnded) ?
				AITerminalConfiguration.Rse : AITerminalConfiguration.Differential;
			// Min and max must convert to double. Digital-style object values here would throw.
			m_IoTask.AIChannels.CreateVoltageChannel(ResourcePath, "",
				Term, Convert.ToDouble(Resource.MinPhysical), Convert.ToDouble(Resource.MaxPhysical), AIVoltageUnits.Volts);

			// Create the reader
			this.Reader = new AnalogSingleChannelReader(m_IoTask.Stream);

			// Setup the parent
			m_Parent = Resource;
		}

		public override bool PerformIO()
		{
			try
			{
				// Read current value
				PhysicalValue = Reader.ReadSingleSample();
				return true;
			}
			catch (DaqException /*ex*/)
			{
				return false;
			}
		}
	}

	class PResourceAO : PResource
	{
		protected AnalogSingleChannelWriter Writer;

		public PResourceAO(ref LResource Resource, string IoPath)
		{
			// Copy resource path
			ResourcePath = IoPath;

			// Create the task
			m_IoTask = new Task();

			// Create the channel
			m_IoTask.AOChannels.CreateVoltageChannel(ResourcePath, "",
				Convert.ToDouble(Resource.MinPhysical), Convert.ToDouble(Resource.MaxPhysical), AOVoltageUnits.Volts);

			// Create the writer
			this.Writer = new AnalogSingleChannelWriter(m_IoTask.Stream);

			// Setup the parent
			m_Parent = Resource;
		}

		public override bool PerformIO()
		{
			try
			{
				// Write current value
				Writer.WriteSingleSample(true, Convert.ToDouble(PhysicalValue));
				return true;
			}
			catch (DaqException /*ex*/)
			{
				return false;
			}
		}
	}

	class PResourceDI : PResource
	{
		protected DigitalSingleChannelReader Reader;

		public PResourceDI(ref LResource Resource, string IoPath)
		{
			// Copy resource path
			ResourcePath = IoPath;

			// Create the task
			m_IoTask = new Task();

			// Create the channel
			m_IoTask.DIChannels.CreateChannel(ResourcePath,"",ChannelLineGrouping.OneChannelForEachLine);

			// Create the reader
			this.Reader = new DigitalSingleChannelReader(m_IoTask.Stream);

			// Setup the parent
			m_Parent = Resource;
		}

		public override bool PerformIO()
		{
			try
			{
				// Read current state
				PhysicalValue = this.Reader.ReadSingleSampleSingleLine();
				return true;
			}
			catch (DaqException /*ex*/)
			{
				return false;
			}
		}
	}

	class PResourceDO : PResource
	{
		protected DigitalSingleChannelWriter Writer;

		public PResourceDO(ref LResource Resource, string IoPath)
		{
			// Copy resource path
			ResourcePath = IoPath;

			// Create the task
			m_IoTask = new Task();

			// Create the channel
			m_IoTask.DOChannels.CreateChannel(ResourcePath,"",ChannelLineGrouping.OneChannelForEachLine);

			// Create the writer
			this.Writer = new DigitalSingleChannelWriter(m_IoTask.Stream);

			// Setup the parent
			m_Parent = Resource;
		}

		public override bool PerformIO()
		{
			try
			{
				// Write current state
				this.Writer.WriteSingleSampleSingleLine(true, Convert.ToBoolean(PhysicalValue));
				return true;
			}
			catch (DaqException /*ex*/)
			{
				return false;
			}
		}
	}
}
