/*
 * Sends an outgoing CAN message on the device in the current list whose software channel matches
 * the message's. Before sending it checks that the channel is active, plugged in, not silent and
 * able to carry the frame format. A failure stops the message's sending and raises the halt
 * request and, for most failures, the error event. SetCanDeviceList replaces the list, and a null
 * list is reported as not being on the bus.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using CANLib;

using LogWrapper;

namespace CanLoggerApp
{
    [CLSCompliant(false)]
    public class SendHardwareGlue
    {
        /// <summary>
        /// Holds the caller's list itself, not a copy, so later changes to that list are seen on
        /// the next send.
        /// </summary>
        List<IDevice> _CANDevicesList;

        #region EventHandlers
        /// <summary>
        /// Both events are invoked with no null check, so handlers must be attached before any send
        /// fails.
        /// </summary>
        public event ErrorHandler ErrorOccurdEvent;
        public event ErrorHaltRequestHandler ErrorHaltRequestEvent;
        #endregion

        #region ConstructorFunctions

        /// <summary>
        /// Creates a new sender
        /// </summary>
        public SendHardwareGlue(List<IDevice> canDeviceList)
        {
            SetCanDeviceList(canDeviceList);
        }

        public void SetCanDeviceList(List<IDevice> canDeviceList)
        {
            _CANDevicesList = canDeviceList;
        }

        #endregion


        #region ReceiveFunctions
        /// <summary>
        /// Sends the message on the device whose software channel matches the message's channel.
        /// </summary>
        /// <param name="message"></param>
        public void OnSendCanMessage(CanMessageData message)
        {
            bool swChannelFound = false;
            IDevice senderDevice = null;
            try
            {
                if (_CANDevicesList == null)
                {
                    throw new CANException("Error not on bus");
                }

                if (_CANDevicesList.Count <= 0)
                {
                    throw new CANException("No active channels. Chn:" + message.SoftwareChannel);
                }

                // Every device with a matching channel is checked and sent on, not just the first.
                // A matching device that is off the bus still counts as found, so no error is
                // raised and nothing is sent.
                foreach (IDevice canDevice in _CANDevicesList)
                {
                    if (canDevice.SoftwareChannel == message.SoftwareChannel)
                    {
                        if (!canDevice.isActive) throw new CANException("Error sending CAN frame on channel " + message.SoftwareChannel + ", channel not active.");
                        if (!canDevice.isPluggedIn) throw new CANException("Error sending CAN frame on channel " + message.SoftwareChannel + ", hardware is not plugged in.");
                        if (canDevice.isSilent) throw new CANException("Error sending CAN frame on channel " + message.SoftwareChannel + ", channel is in silent mode.");
                        // A classical channel refuses a frame flagged as CAN FD; an FD channel
                        // accepts both kinds.
                        if (!canDevice.isCanFd && ((CanMessageData)message).isFDChannel)
                            throw new CANException("Error sending, Classical CAN channel does not support CAN FD frame formats.");

                        // Send the message
                        if (canDevice.isOnBus)
                        {
                            // senderDevice is set only just before Send, so the hardware catch
                            // below can dispose only the device that was actually sending.
                            senderDevice = canDevice;
                            canDevice.Send(message);
                        }
                        swChannelFound = true;
                    }
                }
                if (!swChannelFound) throw new CANException("Error sending CAN frame on channel " + message.SoftwareChannel + ", channel does not exist.");
            }
            catch (CANException cex)
            {
                message.StopSend();
                ErrorHaltRequestEvent(null, "Error sending");
                // ShowingErrorInfo is raised around the error event, so a failure of the same
                // message while its error is still being shown is not reported a second time.
                if (!message.ShowingErrorInfo)
                {
                    message.ShowingErrorInfo = true;
                    ErrorOccurdEvent(cex, "Error sending can-frame");
                    message.ShowingErrorInfo = false;
                }
            }
            catch (CANHardwareException hex)
            {
                message.StopSend();
                ErrorHaltRequestEvent(null, "Error sending");

                // Only devices of this one type are disposed after a hardware failure; other
                // device types stay as they are.
                if (senderDevice is KomodoCANLib.KomodoDevice)
                {
                    senderDevice.Dispose();
                }

                if (!message.ShowingErrorInfo)
                {
                    message.ShowingErrorInfo = true;
                    ErrorOccurdEvent(hex, "Error sending can-frame");
                    message.ShowingErrorInfo = false;
                }
            }
            catch (System.NullReferenceException nex)
            {
                message.StopSend();
                ErrorHaltRequestEvent(null, "Error sending");

                if (!message.ShowingErrorInfo)
                {
                    message.ShowingErrorInfo = true;
                    ErrorOccurdEvent(nex, "Error sending can-frame");
                    message.ShowingErrorInfo = false;
                }
            }
            catch (InvalidOperationException)
            {
                // Stops the send and requests a halt, but raises no error event.
                message.StopSend();
                ErrorHaltRequestEvent(null, "Error sending");
            }
        }
        #endregion
    }
}
