/*
 * Describes the PTCPCB series temperature controller on top of PTC10K. It overrides only the
 * identity strings, the schema resource key and image loading. GetProductImage picks one of two
 * PNGs embedded in this assembly and decodes it into a System.Drawing.Image.
 */
namespace Fenlerio.UsbKit
{
    public class PTCPCB : PTC10K
    {
        private const string RESOURCE_IMAGE_SMALL = "Fenlerio.UsbKit.Images.PTC-PCB-USB2.png";
        private const string RESOURCE_IMAGE_LARGE = "Fenlerio.UsbKit.Images.PTC-PCB-USB-large3.png";

        /// <summary>
        /// Replaces the base class schema resource key with this series' own key.
        /// </summary>
        protected override string DEVICE_SCHEMA_RESOURCE { get { return "PTCPCB_SCHEMA"; } }

        public override string DeviceClass { get { return "http://www.soldanor.com/schema/prod/ptcpcb-1.0"; } }

        public override string DisplayName { get { return "PTCPCB Series"; } }

        public override string Description { get { return "PTCPCB Series Temperature Controller"; } }

        public override bool GetProductImage(out System.Drawing.Image Img, ImageTypeEnum ImageType)
        {
            Img = null;

            System.Reflection.Assembly executing_assembly = System.Reflection.Assembly.GetExecutingAssembly();
            System.IO.Stream ResourceStrm;
            // ImageFull selects the large picture and every other ImageTypeEnum value gets the
            // small one; the method returns true whenever decoding does not throw.
            if (ImageType == ImageTypeEnum.ImageFull)
                ResourceStrm = executing_assembly.GetManifestResourceStream(RESOURCE_IMAGE_LARGE);
            else
                ResourceStrm = executing_assembly.GetManifestResourceStream(RESOURCE_IMAGE_SMALL);
            Img = System.Drawing.Image.FromStream(ResourceStrm);
            return true;
        }
    }
}
