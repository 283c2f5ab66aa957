/*
 * Keeps all temperature controller behaviour of the base and changes only its identity: schema
 * resource, device class, display name, description and product images. The base reads
 * DEVICE_SCHEMA_RESOURCE and DeviceClass when it validates config XML, so incoming documents are
 * checked against this model's schema and namespace.
 */
namespace Fenlerio.UsbKit
{
	public class LDTC22TC : LDTCxx20TC
	{
		private const string RESOURCE_IMAGE_SMALL = "Fenlerio.UsbKit.img.LDTC2-2USB-TC2.png";

		private const string RESOURCE_IMAGE_LARGE = "Fenlerio.UsbKit.img.LDTC2-2USB-large-TC2.png";

		protected override string DEVICE_SCHEMA_RESOURCE
		{
			get
			{
				return "LDTC22TC_SCHEMA";
			}
		}

		public override string DeviceClass
		{
			get
			{
				return "http://www.soldanor.com/schema/prod/LDTC22TC-1.0";
			}
		}

		public override string DisplayName
		{
			get
			{
				return "LDTC2/2x";
			}
		}

		public override string Description
		{
			get
			{
				return "LDTC2/2x series temperature controller";
			}
		}

		public override bool GetProductImage(out System.Drawing.Image Img, ImageTypeEnum ImageType)
		{
			Img = null;
			System.Reflection.Assembly executingAssembly = System.Reflection.Assembly.GetExecutingAssembly();
			// Any image type other than ImageFull gets the small picture, and the method reports
			// success in both cases.
			if (ImageType == ImageTypeEnum.ImageFull)
			{
				Img = System.Drawing.Image.FromStream(executingAssembly.GetManifestResourceStream("Fenlerio.UsbKit.img.LDTC2-2USB-large-TC2.png"));
			}
			else
			{
				Img = System.Drawing.Image.FromStream(executingAssembly.GetManifestResourceStream("Fenlerio.UsbKit.img.LDTC2-2USB-TC2.png"));
			}
			return true;
		}
	}
}
