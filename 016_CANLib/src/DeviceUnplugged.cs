/*
 * Callback signature taking only the sender, used for device-unplugged events.
 */
namespace CANLib
{
    public delegate void DeviceUnplugged( object sender );
}
