/*
 * Holds the state of one transport-protocol transfer: the announced header fields, the buffer the
 * data packets fill, and the time of the last frame for the idle timeout. Setters for counts and
 * sizes throw J1939BadParamException on out-of-range values. The key properties give the lookup
 * keys the protocol engine stores the session under.
 */
namespace J1939
{
	internal class MultiPackageSession
	{
		private bool _isTx;

		/// <summary>
		/// Environment.TickCount in milliseconds, refreshed on each matching frame; the engine
		/// drops the session once it is more than 1000 ms old.
		/// </summary>
		private int _lastReceivedTime;

		/// <summary>
		/// Top identifier byte of the announce frame, reused when the message identifier is
		/// rebuilt.
		/// </summary>
		private uint _highBits;
		/// <summary>
		/// Sized to the announced total; data packets copy into it in 7-byte slices.
		/// </summary>
		private byte[] _data;

		private byte _nextSequenceNumber;
		private byte _nextPacketNumberToBeSent;
		private byte _numberOfPacketsThatCanBeSent;
		private byte _maximumNumberOfPackets;
		private byte _totalNumberOfPackets;
		private ushort _totalMessageSize;

		private int _softwareChannel;
		private byte _sourceAddress;
		private byte _destinationAddress;

		private uint _pgn;
		private byte _controlByte;


		public bool IsTx
		{
			get
			{
				return _isTx;
			}

			set
			{
				_isTx = value;
			}
		}

		public int LastReceivedTime
		{
			get
			{
				return _lastReceivedTime;
			}

			set
			{
				_lastReceivedTime = value;
			}
		}

		public uint HighBits
		{
			get
			{
				return _highBits;
			}

			set
			{
				_highBits = value;
			}
		}


		public byte[] Data
		{
			get
			{
				return _data;
			}

			set
			{
				_data = value;
			}
		}


		public byte NextSequenceNumber
		{
			get
			{
				return _nextSequenceNumber;
			}

			set
			{
				// Sequence numbers start at 1, so 0 is rejected.
				if (value == 0)
				{
					throw new J1939BadParamException("Value cannot be set to 0");
				}
				_nextSequenceNumber = value;
			}
		}


		public byte NextPacketNumberToBeSent
		{
			get
			{
				return _nextPacketNumberToBeSent;
			}

			set
			{
				if (value == 0)
				{
					throw new J1939BadParamException("Value cannot be set to 0");
				}
				_nextPacketNumberToBeSent = value;
			}
		}


		public byte NumberOfPacketsThatCanBeSent
		{
			get
			{
				return _numberOfPacketsThatCanBeSent;
			}

			set
			{
				_numberOfPacketsThatCanBeSent = value;
			}
		}


		public byte MaximumNumberOfPackets
		{
			get
			{
				return _maximumNumberOfPackets;
			}

			set
			{
				if (value == 0 || value == 1)
				{
					throw new J1939BadParamException("Value cannot be set to 0 or 1");
				}
				_maximumNumberOfPackets = value;
			}
		}


		public byte TotalNumberOfPackets
		{
			get
			{
				return _totalNumberOfPackets;
			}

			set
			{
				// At least two packets, matching the smallest accepted size of 9 bytes, which
				// needs 9/7 rounded up = 2.
				if (value == 0 || value == 1)
				{
					throw new J1939BadParamException("Value cannot be set to 0 or 1");
				}
				_totalNumberOfPackets = value;
			}
		}


		public ushort TotalMessageSize
		{
			get
			{
				return _totalMessageSize;
			}

			set
			{
				// Sizes of 8 or less fit one frame, and the upper limit of 1785 is 255 packets of
				// 7 bytes, the most a one-byte packet count allows.
				if (value >= 0 && value <= 8)
				{
					throw new J1939BadParamException("Value cannot be set between 0 and 8");
				}
				else if (value >= 1786 && value <= 65535)
				{
					throw new J1939BadParamException("Value cannot be set between 1786 and 65535");
				}

				_totalMessageSize = value;
			}
		}


		public int SoftwareChannel
		{
			get
			{
				return _softwareChannel;
			}

			set
			{
				_softwareChannel = value;
			}
		}


		public byte SourceAddress
		{
			get
			{
				return _sourceAddress;
			}

			set
			{
				_sourceAddress = value;
			}
		}


		public byte DestinationAddres
		{
			get
			{
				return _destinationAddress;
			}

			set
			{
				_destinationAddress = value;
			}
		}


		public uint Pgn
		{
			get
			{
				return _pgn;
			}

			set
			{
				_pgn = value;
			}
		}


		public byte ControlByte
		{
			get
			{
				return _controlByte;
			}

			set
			{
				_controlByte = value;
			}
		}


		/// <summary>
		/// Same bit layout as J1939ProtocolLayer.GetKeyBAM, so a key built from an incoming frame
		/// finds this session.
		/// </summary>
		public long KeyBAM
		{
			get
			{
				long key = ((long)0x1 << 58);
				if (_isTx == true)
				{
					key |= ((long)0x1 << 59);
				}
				return (key | this._sourceAddress | ((long)this._softwareChannel << (sizeof(uint) * 8)));
			}
		}

		public long KeyCMDT_SA
		{
			get
			{
				long key = ((long)0x1 << 57);
				if (_isTx == true)
				{
					key |= ((long)0x1 << 59);
				}
				return (key | this._sourceAddress | ((long)this._softwareChannel << (sizeof(uint) * 8)));
			}
		}

		/// <summary>
		/// Keyed by the destination address, matching J1939ProtocolLayer.GetKeyCMDT_DA.
		/// </summary>
		public long KeyCMDT_DA
		{
			get
			{
				long key = ((long)0x1 << 57);
				if (_isTx == true)
				{
					key |= ((long)0x1 << 59);
				}
				return (key | this._destinationAddress | ((long)this._softwareChannel << (sizeof(uint) * 8)));
			}
		}


		internal uint GetCanIdBAM()
		{
			// Puts the PGN in bits 8-25 under the saved top byte, plus the source address: top
			// byte 0x18000000, PGN 0xFEF1 and source 0x00 give 0x18FEF100.
			return _highBits | ((uint)Pgn << 8) | _sourceAddress;
		}


		internal uint GetCanIdCMDT()
		{
			// A PDU1 PGN has a zero low byte, so the destination address fills the PDU specific
			// byte: 0x18000000, PGN 0xEF00, destination 0x21 and source 0x33 give 0x18EF2133.
			return _highBits | ((uint)Pgn << 8) | ((uint)_destinationAddress << 8) | _sourceAddress;
		}
	}
}
