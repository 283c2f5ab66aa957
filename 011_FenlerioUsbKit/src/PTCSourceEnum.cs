/*
 * Names an internal or external source, backed by int 0 and 1.
 */
namespace Fenlerio.UsbKit
{
    public enum PTCSourceEnum : int { Internal, External };
}
