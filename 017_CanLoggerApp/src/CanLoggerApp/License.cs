using System.Collections.Generic;
using Microsoft.Win32;

namespace CANLib
{
    /// <summary>
    /// Called when the evaluation time of a licence runs out.
    /// </summary>
    public delegate void onLicenseExpiredDelegate();

    /// <summary>
    /// Stand-in for the maker's hardware licence check, which is not in the tree and can't be
    /// had. It reads the licence keys where Import License stores them and answers "no licence"
    /// for every key and every device, so what the licence gates stays off. It knows no key
    /// scheme: it validates no key and makes none.
    /// </summary>
    public class License
    {
        public enum LicReturnCode
        {
            OK,
            NoLicenseKey,
            NoLicense
        }

        /// <summary>
        /// Called when a demo licence runs out. No licence is ever granted here, so none runs out.
        /// </summary>
        public onLicenseExpiredDelegate OnLicenseExpired { get; set; }

        /// <summary>
        /// NoLicenseKey when no key is stored, else NoLicense: every stored key is refused.
        /// </summary>
        public LicReturnCode CheckLicense()
        {
            return StoredKeys().Count == 0 ? LicReturnCode.NoLicenseKey : LicReturnCode.NoLicense;
        }

        /// <summary>
        /// The licence of one device: type 1, none, whatever keys are stored.
        /// </summary>
        public static Lormetro.Licensor.License CheckLicenseOnDeviceSerial(IDevice device)
        {
            return new Lormetro.Licensor.License { Type = 1 };
        }

        /// <summary>
        /// The stored keys, in the order of their value names "1", "2", ...
        /// </summary>
        public static List<string> StoredKeys()
        {
            var keys = new List<string>();
            using (RegistryKey rk = Registry.CurrentUser.OpenSubKey(CanLoggerApp.AddLicenseKey.LicensesRegistryKey, false))
            {
                if (rk == null)
                {
                    return keys;
                }
                for (int i = 1; i <= rk.ValueCount; i++)
                {
                    object key = rk.GetValue(i.ToString());
                    if (key != null)
                    {
                        keys.Add(key.ToString());
                    }
                }
            }
            return keys;
        }
    }
}
