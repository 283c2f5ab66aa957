/*
 * Sets a laser diode module's fixed figures: laser current up to 2.0, photodiode current ranges of
 * 0.002 and 0.0002, a set voltage up to 2.0 with transfer factors of 1.0, N1 formats for laser and
 * power values, and its own schema resource and images.
 */
namespace Fenlerio.UsbKit
{
	public class LDTC22LD : LaserDiodeModule
	{
		protected override string FORMAT_LASER
		{
			get
			{
				return "N1";
			}
		}

		protected override string FORMAT_POWER
		{
			get
			{
				return "N1";
			}
		}

		protected override LDTC_LDConfig ConfigFactory()
		{
			// Starts from the base defaults and only turns on the photodiode range option in the
			// UI, so every other default stays as the base sets it.
			LDTC_LDConfig lDTC_LDConfig = base.ConfigFactory();
			lDTC_LDConfig.UIEnablePDRange = true;
			return lDTC_LDConfig;
		}

		protected override double ILD_MAX
		{
			get
			{
				return 2.0;
			}
		}

		protected override double IPD_MAX_HIGH
		{
			get
			{
				return 0.002;
			}
		}

		protected override double IPD_MAX_LOW
		{
			get
			{
				// The low photodiode range is one tenth of the high one: 0.0002 against 0.002.
				return 0.0002;
			}
		}

		protected override string IMAGE_LARGE
		{
			get
			{
				return "Fenlerio.UsbKit.img.LDTC2-2USB-large-LD.png";
			}
		}

		protected override string IMAGE_SMALL
		{
			get
			{
				return "Fenlerio.UsbKit.img.LDTC2-2USB-LD.png";
			}
		}

		protected override double VSET_MAX
		{
			get
			{
				return 2.0;
			}
		}

		protected override double XFER_IMON
		{
			get
			{
				return 1.0;
			}
		}

		protected override double XFER_VSET
		{
			get
			{
				return 1.0;
			}
		}

		protected override string DEVICE_SCHEMA_RESOURCE
		{
			get
			{
				return "LDTC22LD_SCHEMA";
			}
		}

		public override string Description
		{
			get
			{
				return "LDTC2/2x series laser driver";
			}
		}

		public override string DeviceClass
		{
			get
			{
				return "http://www.soldanor.com/schema/prod/LDTC22LD-1.0";
			}
		}

		public override string DisplayName
		{
			get
			{
				return "LDTC2/2x";
			}
		}
	}
}
