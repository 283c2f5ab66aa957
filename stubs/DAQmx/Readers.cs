// Stands in for NI-DAQmx's single-channel, single-sample readers and writers: they read and write
// the simulated kit's channel values through a task's stream.
using System;

namespace NationalInstruments.DAQmx
{
	public class AnalogSingleChannelReader
	{
		private readonly DaqStream Stream;
		public AnalogSingleChannelReader(DaqStream stream) { Stream = stream; }

		public double ReadSingleSample()
		{
			Channel ch = Stream.SingleChannel(true);
			return Math.Max(ch.Min, Math.Min(ch.Max, SimulatedKit.GetAnalog(ch.Path)));
		}
	}

	public class AnalogSingleChannelWriter
	{
		private readonly DaqStream Stream;
		public AnalogSingleChannelWriter(DaqStream stream) { Stream = stream; }

		/// <summary>
		/// autoStart is ignored in this stub; in NI-DAQmx it decides whether the write starts the
		/// task itself.
		/// </summary>
		public void WriteSingleSample(bool autoStart, double data)
		{
			Channel ch = Stream.SingleChannel(true);
			if (double.IsNaN(data) || data < ch.Min || data > ch.Max)
				throw new DaqException(string.Format("{0} V is outside the range of {1}.", data, ch.Path));
			SimulatedKit.SetAnalog(ch.Path, data);
		}
	}

	public class DigitalSingleChannelReader
	{
		private readonly DaqStream Stream;
		public DigitalSingleChannelReader(DaqStream stream) { Stream = stream; }

		public bool ReadSingleSampleSingleLine()
		{
			return SimulatedKit.GetLine(Stream.SingleChannel(false).Path);
		}
	}

	public class DigitalSingleChannelWriter
	{
		private readonly DaqStream Stream;
		public DigitalSingleChannelWriter(DaqStream stream) { Stream = stream; }

		public void WriteSingleSampleSingleLine(bool autoStart, bool data)
		{
			SimulatedKit.SetLine(Stream.SingleChannel(false).Path, data);
		}
	}
}
