/*
 * Holds one database row for a bound grid: name, file name, software channel as text and CAN
 * protocol. It raises PropertyChanged when the name, file name or channel actually changes. Rows
 * can be built from another row, from a Database or from explicit values. The name setter rejects
 * a null or empty name whenever the stored file name is not the empty string, so the order in
 * which name and file name are assigned matters.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using CANLib;

namespace CanCommon
{
    public class DatabaseGridObj : INotifyPropertyChanged
    {
        /// <summary>
        /// Starting with an empty file name keeps the name check from rejecting an empty name.
        /// </summary>
        public DatabaseGridObj()
        {
            _sName = "";
            _softwareChannel = "0";
            _sFileName = "";
        }
            /// <summary>
            /// Stored as text; the numeric constructor converts with ToString, so channel 2 becomes
            /// "2".
            /// </summary>
            public string SoftwareChannel
        {
            get { return _softwareChannel; }
            set
            {
                if (_softwareChannel != value)
                {
                    _softwareChannel = value;
                    NotifyPropertyChanged("SoftwareChannel");
                }
            }
        }
        private canProtocol _canProtocol;
        public canProtocol CanProtocol
        {
            get { return _canProtocol; }
            // Unlike the other properties, this raises no PropertyChanged, so bound views are not
            // told of a protocol change.
            set
            {
                _canProtocol = value;
            }
        }
        /// <summary>
        /// Fields start empty here, so the name check sees an empty filename. A null or empty
        /// name is therefore accepted before the filename is copied.
        /// </summary>
        public DatabaseGridObj(DatabaseGridObj original) : this()
        {
            DatabaseName = original.DatabaseName;
            DatabaseFilename = original.DatabaseFilename;
            SoftwareChannel = original.SoftwareChannel;
            CanProtocol = original.CanProtocol;
        }
        public DatabaseGridObj(Database original)
        {
            // Without chaining to the parameterless constructor, the file name is still null here;
            // null differs from the empty string, so a null or empty database name throws.
            this.DatabaseName = original.DatabaseName;
            this.DatabaseFilename = original.DatabaseFilename;
            this.SoftwareChannel = original.SoftwareChannel.ToString();
            this.CanProtocol = original.CanProtocol;
        }
        /// <summary>
        /// Writes the fields directly, bypassing the name check and raising no events.
        /// </summary>
        public DatabaseGridObj(string Name, string FileName, int assocChannel, canProtocol CANProtocol)
        {
           _sFileName = FileName;
            _sName = Name;
            _softwareChannel = assocChannel.ToString();
            _canProtocol= CANProtocol;
        }
        private string _sName;
        private string _softwareChannel;
        private string _sFileName;
        public String DatabaseFilename
        {
            get { return _sFileName; }
            set
            {
                if (_sFileName !=  value)
                {
                    _sFileName = value;
                    NotifyPropertyChanged("DatabaseFilename");
                }
            }
        }
        public String DatabaseName
        {
            get
            {
                return _sName;
            }
            set
            {
                // Example: with file name "a.dbc", assigning "" or null throws; with file name "",
                // both are accepted.
                if ((value == null) && (this._sFileName != string.Empty))
                {
                     throw new CanCommonException("The name should not be empty");
                }
                if ((value == string.Empty)  && (this._sFileName != string.Empty))
                {
                    throw new CanCommonException("The name should not be empty");
                }
                if (value != _sName)
                {
                    _sName = value;
                    NotifyPropertyChanged("DatabaseName");
                }
            }
        }
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Handlers that throw InvalidOperationException are ignored; any other exception reaches
        /// the setter's caller.
        /// </summary>
        private void NotifyPropertyChanged(String info)
        {
            try
            {
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new PropertyChangedEventArgs(info));
                }
            }
            catch (InvalidOperationException )
            {
            }
        }
    }
}
