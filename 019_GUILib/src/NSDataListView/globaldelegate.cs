/*
 * Declares a callback type that takes one CanMessageData and returns nothing.
 */
using CANLib;

namespace GUILib.NSDataListView
{
    public delegate void addNewMessageDelegate(CanMessageData NewMsg);
}
