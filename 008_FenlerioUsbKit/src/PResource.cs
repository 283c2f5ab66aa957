/*
 * Base for a physical IO channel: subclasses create a DAQmx Task on ResourcePath, keep their
 * owning LResource as Parent, and move PhysicalValue to or from hardware in PerformIO.
 */
using System;
using NationalInstruments.DAQmx;

namespace Fenlerio.UsbKit
{
	public class PResource
	{
		protected Task m_IoTask;
		protected LResource m_Parent;
		public DeviceViewType ModuleType;

		public object PhysicalValue;
		public string PhysicalUnits;
		public object LogicalValue;
		public string LogicalUnits;
		public bool EnableDisplay;

		public string ResourcePath;

		public virtual bool PerformIO()
		{
			throw new Exception("PerformIO was not overridden.");
		}

		public LResource Parent
		{
			get { return m_Parent; }
		}

		protected PResource()
		{
			m_IoTask = null;
			m_Parent = null;
		}
	}
}
