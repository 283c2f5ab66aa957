/*
 * Enums for the kinds of IO channel and the named functions that DAQ maps to device channel paths.
 */
namespace Fenlerio.UsbKit
{
	public enum IoTypeEnum
	{
		IoAnalogInDifferential = 1,
		IoAnalogInSingleEnded = 0,
		IoDigitalIn = 2,
		IoDigitalOut = 3,
		IoAnalogOut = 4
	};

	public enum IoFunctionEnum
	{
		LaserSetpoint,
		LaserCurrentMonitor,
		LaserPowerMonitor,
		LaserLimitMonitor,
		LaserEnable,
		LaserLimitFlag,
		TempSetpoint,
		TempActualMonitor,
		TempSetMonitor,
		TempEnable,
		AuxInputA,
		AuxInputB
	};
}
