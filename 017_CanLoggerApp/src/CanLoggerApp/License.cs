namespace CANLib
{
    /// <summary>
    /// Called when the evaluation time of a licence runs out.
    /// </summary>
    public delegate void onLicenseExpiredDelegate();

    /// <summary>
    /// Stand-in for the maker's hardware licence check, which can't be had: it answers "no
    /// licence" for every key and every device, so what the licence gates stays off.
    /// </summary>
    public class License
    {
        public enum LicReturnCode
        {
            OK,
            NoLicense
        }

        public LicReturnCode CheckLicense()
        {
            return LicReturnCode.NoLicense;
        }

        public static Lormetro.Licensor.License CheckLicenseOnDeviceSerial(IDevice device)
        {
            return new Lormetro.Licensor.License { Type = 1 };
        }
    }
}
