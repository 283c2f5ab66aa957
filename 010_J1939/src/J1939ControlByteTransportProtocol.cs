/*
 * Values of the first data byte of transport-protocol connection-management frames, which the
 * engine both switches on and writes.
 */
namespace J1939
{
	enum J1939ControlByteTransportProtocol
	{
		RequestToSend = 0x10,
		ClearToSend = 0x11,
		EndOfMessageAck = 0x13,
		ConnectionAbort =  0xFF,
		BroadCastAnnounce = 0x20
	}
}
