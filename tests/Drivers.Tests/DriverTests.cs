using System;
using System.Collections.Generic;
using System.Linq;
using CANLib;
using CastorUSBLib;
using KomodoCANLib;
using KvaserCANLib;
using PeakCANLib;
using SoftingCANLib;
using VectorCANLib;
using Xunit;

namespace Drivers.Tests
{
    /// <summary>
    /// Each driver on its stand-in: it lists its channels, and a frame sent on the first comes back
    /// on it as Tx and arrives on the second as Rx.
    /// </summary>
    public class DriverTests
    {
        static void RoundTrip(IDriver driver, Func<List<IDevice>> list, bool hasSerial = true, bool reportsState = false)
        {
            Assert.True(driver.InitializeBool());
            List<IDevice> devices = list();
            Assert.True(devices.Count >= 2);
            Assert.True(devices.All(d => d.isPluggedIn));
            if (hasSerial)
                Assert.NotEqual("", devices[0].SerialNumber);

            using (Channel a = new Channel(devices[0], 1), b = new Channel(devices[1], 2))
            {
                Assert.True(a.Device.isOnBus);
                CanMessageData sent = new CanMessageData { CanId_29bit = 0x1ABCDE, isExtended = true, Dlc = 3, SoftwareChannel = 1 };
                sent.CanData[0] = 0x11; sent.CanData[1] = 0x22; sent.CanData[2] = 0x33;
                a.Device.Send(sent);

                CanMessageData tx = a.Next("Tx"), rx = b.Next("Rx");
                Assert.Equal(1, tx.SoftwareChannel);
                Assert.Equal(2, rx.SoftwareChannel);
                foreach (CanMessageData m in new[] { tx, rx })
                {
                    Assert.Equal(0x1ABCDEu, m.CanId_29bit);
                    Assert.True(m.isExtended);
                    Assert.Equal(3u, m.Dlc);
                    Assert.Equal(new byte[] { 0x11, 0x22, 0x33 }, m.CanData.Take(3));
                }
                if (reportsState)
                {
                    ChipInfo s;
                    Assert.True(a.States.TryTake(out s, 5000));
                    Assert.Equal(ECHIPSTATE.ACTIVE, s.CHIPSTATE);
                }
            }
        }

        [Fact]
        public void Kvaser() { RoundTrip(KvaserDriver.Instance, KvaserDriver.Instance.getDeviceList, reportsState: true); }

        [Fact]
        public void Castor() { RoundTrip(CastorUSBDriver.Instance, CastorUSBDriver.Instance.getDeviceList); }

        [Fact]
        public void Komodo() { RoundTrip(KomodoDriver.Instance, KomodoDriver.Instance.getDeviceList); }

        // The Peak id comes from WMI, which this runtime lacks.
        [Fact]
        public void Peak() { RoundTrip(PeakDriver.Instance, PeakDriver.Instance.getDeviceList, hasSerial: false); }

        [Fact]
        public void Softing() { RoundTrip(SoftingDriver.Instance, SoftingDriver.Instance.getDeviceList); }

        // Start and Stop again and again as the program drives a channel: it goes on bus each
        // time (Softing's channel was initialized twice, Kvaser and Castor ran out of handles,
        // Vector's new port had no init access, the Komodo stand-in refused the features held).
        [Theory]
        [InlineData("Softing")]
        [InlineData("Kvaser")]
        [InlineData("Castor")]
        [InlineData("Komodo")]
        [InlineData("Vector")]
        public void GoesOnBusAgainAfterGoingOff(string name)
        {
            Func<List<IDevice>> list = name switch
            {
                "Softing" => SoftingDriver.Instance.getDeviceList,
                "Kvaser" => KvaserDriver.Instance.getDeviceList,
                "Castor" => CastorUSBDriver.Instance.getDeviceList,
                "Komodo" => KomodoDriver.Instance.getDeviceList,
                _ => VectorDriver.Instance.getDeviceList,
            };
            Assert.True(((IDriver)list.Target).InitializeBool());
            IDevice device = list()[0];
            using (Channel a = new Channel(device, 1))
            {
                for (int i = 0; i < 20; i++)
                {
                    a.Device.StopListening();
                    a.Device.GoOffBus();
                    a.Device.OpenChannel();
                    a.Device.GoOnBus();
                    a.Device.StartListening();
                    Assert.True(a.Device.isOnBus);
                }
            }
        }

        [Fact]
        public void Vector() { RoundTrip(VectorDriver.Instance, VectorDriver.Instance.getDeviceList, reportsState: true); }
    }
}
