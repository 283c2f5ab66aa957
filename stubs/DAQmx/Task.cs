// Stands in for NI-DAQmx's Task and its AI/AO/DI/DO channel collections: a task holds one or more
// channels of the simulated kit, and its Stream is what the readers and writers act on.
using System;
using System.Collections.Generic;

namespace NationalInstruments.DAQmx
{
	public enum AITerminalConfiguration
	{
		Differential,
		Rse
	}

	public enum AIVoltageUnits
	{
		Volts
	}

	public enum AOVoltageUnits
	{
		Volts
	}

	public enum ChannelLineGrouping
	{
		OneChannelForEachLine
	}

	internal class Channel
	{
		public string Path;
		public bool IsAnalog;
		public double Min;
		public double Max;
	}

	public class Task : IDisposable
	{
		internal readonly List<Channel> Channels = new List<Channel>();

		public Task()
		{
			AIChannels = new AIChannelCollection(this);
			AOChannels = new AOChannelCollection(this);
			DIChannels = new DIChannelCollection(this);
			DOChannels = new DOChannelCollection(this);
			Stream = new DaqStream(this);
		}

		public AIChannelCollection AIChannels { get; private set; }
		public AOChannelCollection AOChannels { get; private set; }
		public DIChannelCollection DIChannels { get; private set; }
		public DOChannelCollection DOChannels { get; private set; }
		public DaqStream Stream { get; private set; }

		internal void AddAnalog(string path, double min, double max)
		{
			if (min >= max)
				throw new DaqException(string.Format("Minimum {0} must be below maximum {1}.", min, max));
			SimulatedKit.CheckAnalog(path);
			Channels.Add(new Channel { Path = path, IsAnalog = true, Min = min, Max = max });
		}

		internal void AddLine(string path)
		{
			SimulatedKit.CheckLine(path);
			Channels.Add(new Channel { Path = path, IsAnalog = false });
		}

		public void Dispose()
		{
			Channels.Clear();
		}
	}

	public class AIChannelCollection
	{
		private readonly Task Owner;
		internal AIChannelCollection(Task owner) { Owner = owner; }

		/// <summary>
		/// This stub ignores the channel name, terminal configuration and units, and accepts only
		/// one existing channel path; NI-DAQmx also takes lists and ranges such as "Dev1/ai0:3".
		/// </summary>
		public void CreateVoltageChannel(string physicalChannelName, string nameToAssignChannel,
			AITerminalConfiguration terminalConfiguration, double minimumValue, double maximumValue, AIVoltageUnits units)
		{
			if (physicalChannelName.IndexOf("/ai", StringComparison.OrdinalIgnoreCase) < 0)
				throw new DaqException(string.Format("\"{0}\" is not an analog input.", physicalChannelName));
			Owner.AddAnalog(physicalChannelName, minimumValue, maximumValue);
		}
	}

	public class AOChannelCollection
	{
		private readonly Task Owner;
		internal AOChannelCollection(Task owner) { Owner = owner; }

		public void CreateVoltageChannel(string physicalChannelName, string nameToAssignChannel,
			double minimumValue, double maximumValue, AOVoltageUnits units)
		{
			if (physicalChannelName.IndexOf("/ao", StringComparison.OrdinalIgnoreCase) < 0)
				throw new DaqException(string.Format("\"{0}\" is not an analog output.", physicalChannelName));
			Owner.AddAnalog(physicalChannelName, minimumValue, maximumValue);
		}
	}

	public class DIChannelCollection
	{
		private readonly Task Owner;
		internal DIChannelCollection(Task owner) { Owner = owner; }

		/// <summary>
		/// The name and line grouping are ignored, and only one existing line is accepted, unlike
		/// NI-DAQmx, which also takes ranges such as "Dev1/port0/line0:3".
		/// </summary>
		public void CreateChannel(string lines, string nameToAssignChannel, ChannelLineGrouping lineGrouping)
		{
			Owner.AddLine(lines);
		}
	}

	public class DOChannelCollection
	{
		private readonly Task Owner;
		internal DOChannelCollection(Task owner) { Owner = owner; }

		public void CreateChannel(string lines, string nameToAssignChannel, ChannelLineGrouping lineGrouping)
		{
			Owner.AddLine(lines);
		}
	}

	public class DaqStream
	{
		private readonly Task Owner;
		internal DaqStream(Task owner) { Owner = owner; }

		/// <summary>The task's single channel of the wanted kind, or a DaqException.</summary>
		internal Channel SingleChannel(bool analog)
		{
			if (Owner.Channels.Count != 1 || Owner.Channels[0].IsAnalog != analog)
				throw new DaqException("The task must hold exactly one channel of this kind.");
			return Owner.Channels[0];
		}
	}
}
