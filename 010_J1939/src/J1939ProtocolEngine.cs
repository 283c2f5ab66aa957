/*
 * Reassembles incoming multi-packet transport-protocol transfers into single messages, and splits
 * outgoing long messages into transport frames. ProcessNewCanFrame queues connection-management
 * (PF 0xEC) and data (PF 0xEB) frames. A worker thread started by Activate drains that queue,
 * keeps one MultiPackageSession per open transfer, drops sessions idle for over a second, and
 * raises NewInternalCanMessageEvent with each completed message. StartSendingTransportProtocol
 * runs on the caller's thread and lets one send through at a time, emitting frames via
 * NewExternalCanMessageEvent. For request-to-send it blocks on a clear-to-send signal that the
 * worker raises, and while a send is in progress completed incoming messages are not raised.
 */
using CANLib;
using System;
using System.Collections.Generic;
using System.Threading;
using System.Reflection;

namespace J1939
{
	public class J1939ProtocolEngine : IProtocolEngine
	{
		private string _protocolName = "J1939 Protocol Engine";

		/// <summary>
		/// Read once from this library's assembly metadata.
		/// </summary>
		private string _moduleVersion = Assembly.GetAssembly(typeof(J1939ProtocolEngine)).GetName().Version.ToString();

		/// <summary>
		/// Frames waiting for the worker; it is also the lock object shared by Activate and the
		/// worker's stop check.
		/// </summary>
		private Queue<CanMessageData> _messageQueue;

		private Thread _canFrameProcessingThread;

		private J1939ProtocolLayer _layer;

		/// <summary>
		/// Open transfers keyed by the 64-bit keys from J1939ProtocolLayer and MultiPackageSession;
		/// in the shown code only the worker thread reads or changes it.
		/// </summary>
		private SortedList<long, MultiPackageSession> _multiPacketsSessionList;

		private bool _shouldStop;

		/// <summary>
		/// Set by the worker when a clear-to-send arrives during a send; the sending thread resets
		/// it after each wait, so it wakes only on a newer grant.
		/// </summary>
		private ManualResetEvent _clearToSend = new ManualResetEvent(false);

		/// <summary>
		/// Works as a one-slot gate: it starts signalled, a sender's WaitOne takes it, and the
		/// finally in StartSendingTransportProtocol reopens it.
		/// </summary>
		private AutoResetEvent _sendingOnGoingMutex = new AutoResetEvent(true);

		/// <summary>
		/// Packet count granted by the latest clear-to-send; the worker writes it before setting
		/// _clearToSend, and the sender reads it after waking.
		/// </summary>
		private int _packetsThatCanBeSent;

		/// <summary>
		/// True while a send holds the gate; it makes the worker forward clear-to-send grants and
		/// hold back reassembled messages.
		/// </summary>
		private bool _isTransmitting;

		public bool IsTransmitting
		{
			get
			{
				return _isTransmitting;
			}
		}


		public J1939ProtocolEngine()
		{
			_messageQueue = new Queue<CanMessageData>();
			_layer = new J1939ProtocolLayer();
			_multiPacketsSessionList = new SortedList<long, MultiPackageSession>();
			_isTransmitting = false;
		}


		/// <summary>
		/// Each pass takes at most one queued frame, expires idle sessions, and then updates
		/// sessions from that frame.
		/// </summary>
		private void processingCanFrames()
		{
			while (true)
			{
				CanMessageData newMessageData;
				lock (_messageQueue)
				{
					// The worker ends only here, under the lock that Activate takes, so Activate
					// either keeps this worker on or starts one after it has ended.
					if (_shouldStop && _multiPacketsSessionList.Count == 0 && _messageQueue.Count == 0)
					{
						_canFrameProcessingThread = null;
						break;
					}
					if (_messageQueue.Count > 0)
					{
						newMessageData = _messageQueue.Dequeue();
					}
					else
					{
						newMessageData = null;
					}
				}

				if (newMessageData == null)
				{
					// On an idle pass, the short sleep keeps the loop from spinning, and the sweep
					// below still runs so sessions time out even without traffic.
					Thread.Sleep(1);
				}

				// Sessions with no frame for more than 1000 ms of Environment.TickCount are
				// dropped. Their keys are collected first, because removing entries inside the
				// foreach would break the enumeration. The index lines up with Keys because a
				// SortedList keeps Keys and Values in one order.
				if (_multiPacketsSessionList.Count > 0)
				{
					int index = 0;
					List<long> sessionToRemove = new List<long>();
					foreach (MultiPackageSession session in _multiPacketsSessionList.Values)
					{
						if (Environment.TickCount - session.LastReceivedTime > 1000)
						{
							sessionToRemove.Add(_multiPacketsSessionList.Keys[index]);
						}
						index++;
					}

					foreach (long sessionKey in sessionToRemove)
					{
						_multiPacketsSessionList.Remove(sessionKey);
					}
				}

				if (newMessageData != null)
				{
					// A malformed frame throws one of the exception types caught at the end of
					// this block; the frame is dropped and the loop goes on.
					try
					{
						if (_layer.GetPF(newMessageData.CanId_32bit) == 0xEC)
						{
							switch (newMessageData.CanData[0])
							{
								case (byte)J1939ControlByteTransportProtocol.BroadCastAnnounce:
								case (byte)J1939ControlByteTransportProtocol.RequestToSend:
								{
									// Fields come from the announce: bytes 1-2 are the total size
									// (little-endian), byte 3 the packet count, bytes 5-7 the PGN.
									// For 10 09 00 02 FF 00 EF 00 that gives size 9, 2 packets and
									// PGN 0xEF00. A count of 0 or 1, or a size of 8 or less or
									// 1786 or more, makes a setter throw, so no session opens.
									MultiPackageSession newSession = new MultiPackageSession();
									newSession.TotalNumberOfPackets = newMessageData.CanData[3];
									newSession.TotalMessageSize = (ushort)(newMessageData.CanData[1] | (newMessageData.CanData[2] << 8));
									newSession.Pgn = (uint)(newMessageData.CanData[5] + (newMessageData.CanData[6] << 8) + (newMessageData.CanData[7] << 16));
									newSession.SourceAddress = _layer.GetSA(newMessageData.CanId_32bit);
									// Keeps the announce's top identifier byte, holding the
									// priority and page bits, for the rebuilt message identifier.
									newSession.HighBits = newMessageData.CanId_32bit & 0xFF000000;
									newSession.DestinationAddres = _layer.GetDA(newMessageData.CanId_32bit);
									newSession.ControlByte = newMessageData.CanData[0];
									newSession.IsTx = newMessageData.IsTx;
									newSession.SoftwareChannel = newMessageData.SoftwareChannel;
									newSession.LastReceivedTime = Environment.TickCount;
									newSession.Data = new byte[newSession.TotalMessageSize];

									if (newMessageData.CanData[0] == (uint)J1939ControlByteTransportProtocol.BroadCastAnnounce)
									{
										// If a session with the same key is already open, the new
										// announce is ignored and the earlier transfer carries on.
										if (_multiPacketsSessionList.ContainsKey(newSession.KeyBAM) == false)
										{
											_multiPacketsSessionList.Add(newSession.KeyBAM, newSession);
										}
									}
									else if (newMessageData.CanData[0] == (uint)J1939ControlByteTransportProtocol.RequestToSend)
									{
										// Request-to-send sessions are keyed by the requester's
										// source address, which the data frames then match through
										// GetKeyCMDT_SA.
										if (_multiPacketsSessionList.ContainsKey(newSession.KeyCMDT_SA) == false)
										{
											_multiPacketsSessionList.Add(newSession.KeyCMDT_SA, newSession);
										}
									}
									break;
								}
								case (byte)J1939ControlByteTransportProtocol.ClearToSend:
								{
									// A clear-to-send comes from the receiver, so its destination
									// is the sender whose request-to-send keyed the session, and it
									// travels the other way.
									if (_multiPacketsSessionList.ContainsKey(_layer.GetKeyCMDT_DA(newMessageData.CanId_32bit, newMessageData.SoftwareChannel, !newMessageData.IsTx)))
									{
										MultiPackageSession session = this._multiPacketsSessionList[_layer.GetKeyCMDT_DA(newMessageData.CanId_32bit, newMessageData.SoftwareChannel, !newMessageData.IsTx)];
										// Byte 1 is the granted packet count and byte 2 the next
										// packet number; a byte 2 of 0 makes the setter throw, so
										// the session is not refreshed and no sender is woken.
										session.NumberOfPacketsThatCanBeSent = newMessageData.CanData[1];
										session.NextPacketNumberToBeSent = newMessageData.CanData[2];
										session.LastReceivedTime = Environment.TickCount;
										if (_isTransmitting)
										{
											// The count is stored before Set so that the waiting
											// sender reads this grant once it wakes.
											_packetsThatCanBeSent = newMessageData.CanData[1];
											_clearToSend.Set();
										}
									}
									break;
								}
								case (byte)J1939ControlByteTransportProtocol.EndOfMessageAck:
								{
									// Looked up by the ack's destination address with the frame's
									// own direction, unlike the clear-to-send above.
									if (_multiPacketsSessionList.ContainsKey(_layer.GetKeyCMDT_DA(newMessageData.CanId_32bit, newMessageData.SoftwareChannel, newMessageData.IsTx)))
									{
										MultiPackageSession session = _multiPacketsSessionList[_layer.GetKeyCMDT_DA(newMessageData.CanId_32bit, newMessageData.SoftwareChannel, newMessageData.IsTx)];
										// Rebuilds the whole payload as one message with the
										// identifier from GetCanIdCMDT. The session is removed
										// either way, but the message is raised only when no send
										// is in progress.
										CanMessageData data = new CanMessageData();
										data.CanData = new byte[session.Data.Length];
										data.Dlc = (uint)session.Data.Length;
										data.SoftwareChannel = session.SoftwareChannel;
										data.CanId_32bit = session.GetCanIdCMDT();
										data.TXRX = newMessageData.TXRX;
										data.Time = newMessageData.Time;
										Buffer.BlockCopy(session.Data, 0, data.CanData, 0, session.Data.Length);
										_multiPacketsSessionList.Remove(_layer.GetKeyCMDT_DA(newMessageData.CanId_32bit, newMessageData.SoftwareChannel, newMessageData.IsTx));
										if (_isTransmitting == false)
										{
											// IsInternal marks the reassembled message so that, if
											// it comes back through ProcessNewCanFrame, it is not
											// queued again.
											data.IsInternal = true;
											NewInternalCanMessageEvent?.Invoke(data);
										}
									}
									break;
								}
							}
						}
						else if (_layer.GetPF(newMessageData.CanId_32bit) == 0xEB)
						{
							// A broadcast session from the same source and direction is tried
							// before a request-to-send one.
							MultiPackageSession session = null;
							if (_multiPacketsSessionList.ContainsKey(_layer.GetKeyBAM(newMessageData.CanId_32bit, newMessageData.SoftwareChannel, newMessageData.IsTx)))
							{     //Package with BAM protocol
								session = _multiPacketsSessionList[_layer.GetKeyBAM(newMessageData.CanId_32bit, newMessageData.SoftwareChannel, newMessageData.IsTx)];
							}
							else if (_multiPacketsSessionList.ContainsKey(_layer.GetKeyCMDT_SA(newMessageData.CanId_32bit, newMessageData.SoftwareChannel, newMessageData.IsTx)))
							{   //Package with CMDT protocol
								session = _multiPacketsSessionList[_layer.GetKeyCMDT_SA(newMessageData.CanId_32bit, newMessageData.SoftwareChannel, newMessageData.IsTx)];
							}

							if (session != null)
							{
								// Byte 0 is the 1-based sequence number n; its 7 payload bytes go
								// to offset (n-1)*7, and the last packet copies only what remains.
								// For a 9-byte message, packet 1 copies 7 bytes to offset 0 and
								// packet 2 copies 9 - 7 = 2 bytes to offset 7. A sequence number
								// of 0 gives a negative offset, so BlockCopy throws an
								// ArgumentException, which the catch absorbs.
								int count = (((newMessageData.CanData[0]) - 1) * (7)) < (session.Data.Length - 7) ? 7 : session.Data.Length - (((newMessageData.CanData[0]) * (7)) - 7);
								Buffer.BlockCopy(newMessageData.CanData, 1, session.Data, ((newMessageData.CanData[0]) - 1) * (7), count);
								session.LastReceivedTime = Environment.TickCount;
								// Broadcast transfers finish when the packet numbered as the
								// announced total arrives; request-to-send transfers finish on the
								// end-of-message ack instead.
								if (newMessageData.CanData[0] == session.TotalNumberOfPackets && session.ControlByte == (uint)J1939ControlByteTransportProtocol.BroadCastAnnounce)
								{
									CanMessageData data = new CanMessageData();
									data.CanData = new byte[session.Data.Length];
									data.Dlc = (uint)session.Data.Length;
									data.SoftwareChannel = session.SoftwareChannel;
									data.CanId_32bit = session.GetCanIdBAM();
									data.Time = newMessageData.Time;
									data.TXRX = newMessageData.TXRX;
									Buffer.BlockCopy(session.Data, 0, data.CanData, 0, session.Data.Length);
									_multiPacketsSessionList.Remove(_layer.GetKeyBAM(newMessageData.CanId_32bit, newMessageData.SoftwareChannel, newMessageData.IsTx));
									if (_isTransmitting == false)
									{
										data.IsInternal = true;
										NewInternalCanMessageEvent?.Invoke(data);
									}
								}
							}
						}
					}
					catch (ArgumentException) { }
					catch (KeyNotFoundException) { }
					catch (NullReferenceException) { }
					catch (J1939BadParamException) { }
				}
			}
		}




		/// <summary>
		/// PDU1 identifiers are sent by request-to-send with flow control, and PDU2 identifiers by
		/// broadcast announce. The call blocks on the caller's thread until every packet has gone
		/// out or a grant times out.
		/// </summary>
		public void StartSendingTransportProtocol(CanMessageData canMsgData, StopSendDelegate func)
		{
			bool gateTaken = false;
			try
			{
				// Waits only 1 ms for the gate; if another send holds it, this call returns
				// without sending anything.
				gateTaken = _sendingOnGoingMutex.WaitOne(1, false);
				if (gateTaken == true)
				{
					_isTransmitting = true;
					if (_layer.IsPDU1Format(canMsgData.CanId_32bit) == true) //TP protocol
					{
						CanMessageData messageToSend = new CanMessageData(func);
						messageToSend.TXRX = "tx";
						messageToSend.SoftwareChannel = canMsgData.SoftwareChannel;
						// Keeps the top byte, sets PF 0xEC, puts the target in the PDU specific
						// byte and keeps the own source address: 0x18EF2133 gives 0x18EC2133.
						messageToSend.CanId_32bit = (((uint)_layer.GetDA(canMsgData.CanId_32bit) << 8) | _layer.GetSA(canMsgData.CanId_32bit) | (canMsgData.CanId_32bit & 0xFF000000) | 0x00EC0000);
						messageToSend.Dlc = 8;
						messageToSend.CanData[0] = (byte)J1939ControlByteTransportProtocol.RequestToSend;
						messageToSend.CanData[1] = (byte)(canMsgData.Dlc & 0xFF);
						messageToSend.CanData[2] = (byte)((canMsgData.Dlc >> 8) & 0xFF);
						// The packet count is the size divided by 7, rounded up: 20 bytes need 3
						// packets and 14 need 2. It is stored as a byte, so only sizes up to 1785
						// fit.
						messageToSend.CanData[3] = (byte)((canMsgData.Dlc % 7) > 0 ? (canMsgData.Dlc / 7) + 1 : (canMsgData.Dlc / 7));
						messageToSend.CanData[4] = 0xFF;
						messageToSend.CanData[5] = (byte)(_layer.GetPGN(canMsgData.CanId_32bit) & 0xFF);
						messageToSend.CanData[6] = (byte)((_layer.GetPGN(canMsgData.CanId_32bit) >> 8) & 0xFF);
						messageToSend.CanData[7] = (byte)((_layer.GetPGN(canMsgData.CanId_32bit) >> 16) & 0xFF);
						int packageQty = messageToSend.CanData[3];
						int packetsCleared = 0;
						NewExternalCanMessageEvent((messageToSend));

						for (int index = 1; index <= packageQty; ++index)
						{
							// A clear-to-send allows as many packets as its byte 1 says; once they
							// are sent, the next packet waits up to 2 s for a new one, and a timeout
							// ends the loop early.
							if (packetsCleared > 0)
							{
								packetsCleared--;
							}
							else if (_clearToSend.WaitOne(2000, false) == true)
							{
								_clearToSend.Reset();
								// This packet uses one slot of the grant, so a clear-to-send for 2
								// covers this packet and the next before the loop waits again.
								packetsCleared = _packetsThatCanBeSent - 1;
							}
							else
							{
								index = packageQty + 1;
								continue;
							}

							messageToSend = new CanMessageData(func);
							messageToSend.TXRX = "tx";
							messageToSend.SoftwareChannel = canMsgData.SoftwareChannel;
							messageToSend.Dlc = 8;
							// Data packets use PF 0xEB with the same addresses and top byte as the
							// request.
							messageToSend.CanId_32bit = _layer.GetSA(canMsgData.CanId_32bit) | ((uint)_layer.GetDA(canMsgData.CanId_32bit) << 8) | (canMsgData.CanId_32bit & 0xFF000000) | 0x00EB0000;
							messageToSend.CanData[0] = (byte)index;
							// Same split as on receive, based on the source array's length: for 20
							// bytes, packets 1 and 2 carry 7 bytes each and packet 3 carries 6
							// from offset 14.
							int count = (((messageToSend.CanData[0]) - 1) * (7)) < (canMsgData.CanData.Length - 7) ? 7 : canMsgData.CanData.Length - (((messageToSend.CanData[0]) * (7)) - 7);
							Buffer.BlockCopy(canMsgData.CanData, (index - 1) * 7, messageToSend.CanData, 1, count);
							NewExternalCanMessageEvent((messageToSend));
						}

						return;
					}
					else //BAM protocol
					{
						CanMessageData messageToSend = new CanMessageData(func);
						messageToSend.TXRX = "tx";
						messageToSend.SoftwareChannel = canMsgData.SoftwareChannel;
						// The broadcast announce goes to the global address 0xFF with PF 0xEC:
						// 0x18FEF133 gives 0x18ECFF33.
						messageToSend.CanId_32bit = (((uint)0xFF) << 8) | _layer.GetSA(canMsgData.CanId_32bit) | (canMsgData.CanId_32bit & 0xFF000000) | 0x00EC0000;
						messageToSend.Dlc = 8;
						messageToSend.CanData[0] = (byte)J1939ControlByteTransportProtocol.BroadCastAnnounce;
						messageToSend.CanData[1] = (byte)(canMsgData.Dlc & 0xFF);
						messageToSend.CanData[2] = (byte)((canMsgData.Dlc >> 8) & 0xFF);
						messageToSend.CanData[3] = (byte)((canMsgData.Dlc % 7) > 0 ? (canMsgData.Dlc / 7) + 1 : (canMsgData.Dlc / 7));
						messageToSend.CanData[4] = 0xFF;
						messageToSend.CanData[5] = (byte)(_layer.GetPGN(canMsgData.CanId_32bit) & 0xFF);
						messageToSend.CanData[6] = (byte)((_layer.GetPGN(canMsgData.CanId_32bit) >> 8) & 0xFF);
						messageToSend.CanData[7] = (byte)((_layer.GetPGN(canMsgData.CanId_32bit) >> 16) & 0xFF);
						int packageQty = messageToSend.CanData[3];
						NewExternalCanMessageEvent((messageToSend));

						// Broadcast packets go out back to back, with no wait for any grant.
						for (int index = 1; index <= packageQty; ++index)
						{
							messageToSend = new CanMessageData(func);
							messageToSend.TXRX = "tx";
							messageToSend.SoftwareChannel = canMsgData.SoftwareChannel;
							messageToSend.Dlc = 8;
							messageToSend.CanId_32bit = ((uint)0xFF << 8) | _layer.GetSA(canMsgData.CanId_32bit) | (canMsgData.CanId_32bit & 0xFF000000) | 0x00EB0000;
							messageToSend.CanData[0] = (byte)index;
							int count = (((messageToSend.CanData[0]) - 1) * (7)) < (canMsgData.CanData.Length - 7) ? 7 : canMsgData.CanData.Length - (((messageToSend.CanData[0]) * (7)) - 7);
							Buffer.BlockCopy(canMsgData.CanData, (index - 1) * 7, messageToSend.CanData, 1, count);
							NewExternalCanMessageEvent((messageToSend));
						}
						return;
					}
				}
			}
			finally
			{
				// Runs even on early return or exception; the send that took the gate reopens it
				// for the next send.
				if (gateTaken)
				{
					_isTransmitting = false;
					_sendingOnGoingMutex.Set();
				}
			}
		}


		public void ProcessNewCanFrame(CanMessageData canMessage)
		{
			if ((this.NewInternalCanMessageEvent != null) || (this.NewExternalCanMessageEvent != null))
			{
				// Only non-internal frames of at most 8 bytes are queued, and only when frames can
				// go out: a sending engine needs the clear-to-send frames even when nobody takes
				// reassembled messages.
				if ((canMessage.IsInternal == false) && (this.NewExternalCanMessageEvent != null) && (canMessage.Dlc <= 8))
				{
					// Only transport-protocol frames are queued: PF 0xEC for connection management
					// and 0xEB for data.
					if ((_layer.GetPF(canMessage.CanId_32bit) == 0xEC) || (_layer.GetPF(canMessage.CanId_32bit) == 0xEB))
					{
						lock (_messageQueue)
						{
							// Queues a new CanMessageData built from the frame rather than the
							// caller's object, since the worker reads it later on another thread.
							_messageQueue.Enqueue(new CanMessageData(canMessage));
						}
					}
				}
			}
		}


		/// <summary>
		/// Raised from the worker thread with each reassembled message, flagged IsInternal.
		/// </summary>
		public event NewCanMsgDelegate NewInternalCanMessageEvent;

		/// <summary>
		/// Receives each frame the engine builds for sending, marked "tx".
		/// </summary>
		public event NewCanMsgDelegate NewExternalCanMessageEvent;




		public string ProtocolName
		{
			get
			{
				return _protocolName;
			}
		}


		public string ModuleVersion
		{
			get
			{
				return _moduleVersion;
			}
		}


		/// <summary>
		/// Starts the worker thread, or keeps on the one still draining after DeActivate, as a
		/// second worker would share its sessions; DeActivate only asks it to stop.
		/// </summary>
		public void Activate(string name)
		{
			lock (_messageQueue)
			{
				_shouldStop = false;
				if (_canFrameProcessingThread != null)
				{
					return;
				}
				_canFrameProcessingThread = new Thread(new ThreadStart(processingCanFrames));

				_canFrameProcessingThread.Name = _protocolName + " thread " + name;
				_canFrameProcessingThread.Start();
			}
		}

		/// <summary>
		/// Only raises the stop flag; the worker keeps running until the queue and every session
		/// are empty, and idle sessions expire after about a second.
		/// </summary>
		public void DeActivate()
		{
			_shouldStop = true;
		}
	}
}
