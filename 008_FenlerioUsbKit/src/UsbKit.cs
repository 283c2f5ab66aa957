// Base definitions of supborting classes and methods

namespace Fenlerio.UsbKit
{
	/// <summary>
	/// This chooses whether the aux input is measured between A0 and A1 or from A0 to ground.
	/// </summary>
	public enum AuxInputModeEnum
	{
		/// <summary>
		/// The controller should read A0-A1 as the aux input value
		/// </summary>
		AuxDifferential,

		/// <summary>
		/// The controller should read A0 - with respect to system ground as the aux input value
		/// </summary>
		AuxSingleEnded
	}
	
	/// <summary>
	/// Defines the kind of hardware that is being represented by the user interface
	/// </summary>
	public enum DeviceViewType
	{
		/// <summary>
		/// The caller is referring to the system component
		/// </summary>
		System,
		
		/// <summary>
		/// The hardware represented is the LaserDriver
		/// </summary>
		LaserDriver,

		/// <summary>
		/// The hardware represented is the TempController
		/// </summary>
		TempController
	}

	/// <summary>
	/// Describes how an image style for a user interface element (single control) should be returned
	/// </summary>
	public enum ImageTypeEnum
	{
		/// <summary>
		/// The graphic returned should be the thumbnail of the element
		/// </summary>
		ImageThumbnail,

		/// <summary>
		/// The graphic returned should be an image of the element
		/// </summary>
		ImageFull
	}

	/// <summary>
	/// This lists the role assigned to an I/O pin. NotAssigned is the first member, so it is the
	/// default value of the enum.
	/// </summary>
	public enum IoFunctionEnum
	{
		/// <summary>
		/// No resource is assigned to this pin
		/// </summary>
		NotAssigned,

		/// <summary>
		/// This pin has been assigned a resource for Laser Setpoint
		/// </summary>
		LaserSetpoint,

		/// <summary>
		/// This pin has been assigned a resource for Laser Enable
		/// </summary>
		LaserEnable,

		/// <summary>
		/// This pin has been assigned a resource to monitor the laser power
		/// </summary>
		LaserPowerMonitor,

		/// <summary>
		/// This pin has been assigned a resource to monitor the laser current
		/// </summary>
		LaserCurrentMonitor,

		/// <summary>
		/// This pin has been assigned a resource to control the laser premier flag
		/// limit.
		/// </summary>
		LaserLimitMonitor,

		/// <summary>
		/// This pin has been assigned a resource to perform laser limit flag direction
		/// control
		/// </summary>
		LaserLimitFlag,

		/// <summary>
		/// This pin has been assigned a resource to monitor temperature setpoint
		/// </summary>
		TempSetpoint,

		/// <summary>
		/// This pin has been assigned a resource to control the temperature enable
		/// </summary>
		TempEnable,

		/// <summary>
		/// This pin has been assigned a resource to monitor the set temperate
		/// </summary>
		TempSetMonitor,

		/// <summary>
		/// This pin has been assigned a resource to monitor the current temperature (TH)
		/// </summary>
		TempActualMonitor,

		/// <summary>
		/// This pin has been assigned a resource to monitor auxilliary input A0
		/// </summary>
		AuxInputA,

		/// <summary>
		/// This pin has been assigned a resource to monitor auxilliary input A1
		/// </summary>
		AuxInputB
	}

	/// <summary>
	/// Defines the kind of IO resource that is being used by a pin
	/// </summary>
	public enum IoTypeEnum
	{
		/// <summary>
		/// Single-ended inputs are measured against ground, while differential inputs are measured
		/// between two pins, matching AuxInputModeEnum.
		/// </summary>
		IoAnalogInSingleEnded,
		IoAnalogInDifferential,
		IoAnalogOut,
		IoDigitalIn,
		IoDigitalOut
	}

	/// <summary>
	/// Specifies the option chosen in the Laser Driver for laser operations pertaining to the feedback method
	/// monitored by the laser driver
	/// </summary>
	public enum LaserFeedbackModeEnum
	{
		/// <summary>
		/// This chooses whether the laser loop regulates on diode current or on monitored optical
		/// power.
		/// </summary>
		LaserModeCurrent,
		LaserModePower
	}

	/// <summary>
	/// Describes the kind of temperate sensor responses that are associated with a given temperature sensor curve.  Determined by the ITC
	/// and returned to the user to identify the direction and magnitude of resistance changes in a thermistor, RTD or TEC curve
	/// </summary>
	public enum SensorTypeEnum
	{
		/// <summary>
		/// Undefined/not valid sensor curve type
		/// </summary>
		None,
		/// <summary>
		/// A temperature curve described using thermistor properties (NTC or PTC) variation with respect to temperature
		/// </summary>
		Thermistor,
		/// <summary>
		/// A temperature coefficient curve describing the properties of a resistive temperature device (PTC) with respect to temperature
		/// </summary>
		RTD,
		/// <summary>
		/// A source measure curve describing a linear response to temperature change (semiconductor)
		/// </summary>
		Linear
	}
}
