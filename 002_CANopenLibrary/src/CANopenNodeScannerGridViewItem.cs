/*
 * Holds one scanned node as a row for a bound grid, keyed by node id and software channel. The
 * constructors set the state text either directly or by mapping a state byte to a name. The
 * setters of Id, State and StateTimeOut raise PropertyChanged only when the value changes, so a
 * bound view refreshes just that cell. Equality, hashing and the ordering operators all use the
 * same pair, Id first and SoftwareChannel second, so a node seen again compares equal to its
 * existing row.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace CANopenLibrary
{
    /// <summary>
    /// Represents a CANopen Node on the same software CAN channel.
    /// PropertyChanged Event available for WinForms Binding.
    /// Use: dgvNodeMonitor.Datasource = BindingListInitialized:
    /// And each time a new node is discovered, 
    /// Use: BindingList.Add(new CANopenNodeScannerGridViewItem(arguments));
    /// Assumes:  same software CAN Channel
    /// </summary>
    public class CANopenNodeScannerGridViewItem : IEquatable<CANopenNodeScannerGridViewItem>, INotifyPropertyChanged
    {

        /// <summary>
        /// Stored only; setting ArriveTime raises no PropertyChanged, so a bound grid is not told
        /// when it changes.
        /// </summary>
        private int _arriveTime;
        private uint _id;
        private string _state;
        private int _stateTimeOut;
        private bool _timedout;
        private int _softwareChannel;

        public CANopenNodeScannerGridViewItem()
        {
            // The field already defaults to 0, so this assignment raises no PropertyChanged.
            StateTimeOut = 0;
            IsTimedOut = false;
        }

        public CANopenNodeScannerGridViewItem(int softwareChannel, uint id, string state)
        {
            _softwareChannel = softwareChannel;
            _id = id;
            _state = state;
            _timedout = false;
            StateTimeOut = 0;
        }

        public CANopenNodeScannerGridViewItem(int softwareChannel, uint id, byte state)
        {
            _softwareChannel = softwareChannel;
            _id = id;
			// Bit 7 is masked off before matching, so 0x85 and 0x05 both give Operational; any
			// value outside the four listed ones, such as 0x01, gives Undefined.
			switch (state & 0x7F) { 
				case 0x00: _state = "Initialisation"; break;
				case 0x05: _state = "Operational"; break;
				case 0x04: _state = "Stopped"; break;
				case 0x7F: _state = "Pre-operational"; break;
				default: _state = "Undefined"; break;
			}
            StateTimeOut = 0;
        }

	
		private void NotifyPropertyChanged(String info)
		{
			// An InvalidOperationException thrown by a handler is swallowed, so the setter still
			// completes with the new value stored; any other exception reaches the caller.
			try 
			{ 
				if (PropertyChanged != null)
				{
					PropertyChanged(this, new PropertyChangedEventArgs(info));
				}
			}
			catch (System.InvalidOperationException)
			{
			}
			
		}

        public int ArriveTime
        {
            get { return _arriveTime; }
            set
            {
                _arriveTime = value;
            }
        }

        public uint Id
        {
            get { return _id; }
            set
            {
                if (value != _id)
                {
                    _id = value;
                    NotifyPropertyChanged("Id");

                }
            }
        }

        public string State
        {
            get { return _state; }
            set
            {
                if (value != _state)
                {
                    _state = value;
                    NotifyPropertyChanged("State");
                }
            }
        }

        public int StateTimeOut
        {
            get { return _stateTimeOut; }
            set
            {
                if (value != _stateTimeOut)
                {
                    _stateTimeOut = value;
                    NotifyPropertyChanged("StateTimeOut");
                }
            }
        }

        /// <summary>
        /// Changing IsTimedOut raises no PropertyChanged, so a bound grid is not notified of it.
        /// </summary>
        public bool IsTimedOut
        {
            get { return _timedout; }
            set
            {
                if (value != _timedout)
                {
                    _timedout = value;
                }
            }
        }

        public int SoftwareChannel
        {
            get { return _softwareChannel; }
            set
            {
                _softwareChannel = value;
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Two items are equal when both Id and SoftwareChannel match; State, timeout and arrival
        /// time are ignored.
        /// </summary>
        public bool Equals(CANopenNodeScannerGridViewItem other)
        {
            if ((object)other == null)
                return false;

            if (Id.Equals(other.Id))
                return SoftwareChannel.Equals(other.SoftwareChannel);
            else return false;
        }

        public override bool Equals(System.Object obj)
        {
            // For null this falls back to Object.Equals, which returns false because this instance
            // is not null; a non-null object of another type throws instead of returning false.
            if (obj == null) return base.Equals(obj);

            if (!(obj is CANopenNodeScannerGridViewItem))
                throw new InvalidCastException("The 'obj' argument is not a Person object.");
            else
                return Equals(obj as CANopenNodeScannerGridViewItem);
        }

        public override int GetHashCode()
        {
            // XOR of the two keys keeps the hash consistent with Equals; for example, Id 3 on
            // channel 1 gives 3 ^ 1 = 2.
            return Id.GetHashCode() ^ SoftwareChannel.GetHashCode();
        }

        public static bool operator ==(CANopenNodeScannerGridViewItem obj1, CANopenNodeScannerGridViewItem obj2)
        {
            // Two null references are equal; a null left operand against a non-null right one is
            // not.
            if ((object)obj1 == null) return (object)obj2 == null;
            return obj1.Equals(obj2);
        }


        public static bool operator !=(CANopenNodeScannerGridViewItem obj1, CANopenNodeScannerGridViewItem obj2)
        {
            if ((object)obj1 == null) return (object)obj2 != null;
            return !obj1.Equals(obj2);
        }

        /// <summary>
        /// Ordering compares Id first and uses SoftwareChannel only to break ties: Id 2 on channel
        /// 9 is below Id 3 on channel 0, while Id 3 on channel 1 is below Id 3 on channel 2.
        /// </summary>
        public static bool operator >=(CANopenNodeScannerGridViewItem obj1, CANopenNodeScannerGridViewItem obj2)
        {
            if (obj1.Id == obj2.Id)
                return obj1.SoftwareChannel >= obj2.SoftwareChannel;
            else return obj1.Id >= obj2.Id;
        }

        public static bool operator <=(CANopenNodeScannerGridViewItem obj1, CANopenNodeScannerGridViewItem obj2)
        {
            if (obj1.Id == obj2.Id)
                return obj1.SoftwareChannel <= obj2.SoftwareChannel;
            else return obj1.Id <= obj2.Id;
        }

        public static bool operator <(CANopenNodeScannerGridViewItem obj1, CANopenNodeScannerGridViewItem obj2)
        {
            if (obj1.Id == obj2.Id)
                return obj1.SoftwareChannel < obj2.SoftwareChannel;
            else return obj1.Id < obj2.Id;
        }

        public static bool operator >(CANopenNodeScannerGridViewItem obj1, CANopenNodeScannerGridViewItem obj2)
        {
            if (obj1.Id == obj2.Id)
                return obj1.SoftwareChannel > obj2.SoftwareChannel;
            else return obj1.Id > obj2.Id;
        }
    }
}
