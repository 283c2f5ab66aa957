/*
 * Holds the logging options (target file names, a handle, a status flag and several switches for
 * how messages and signals are logged) and moves a subset of them to and from a Logging XML
 * element. One constructor fills defaults from a folder path, and the other copies every field
 * from an existing instance. ProcessSaveElements writes eight child elements and
 * ProcessLoadElements reads the same eight names back. The file_name_folder element is filled from
 * LOGGINGFILEPATH on save and read into UserSelectedFileName on load. isSameAs checks exactly the
 * fields that the load restores.
 */
using System;
using System.Xml;

namespace ConfXMLFileDef
{
    public class LoggingSettings
    {
        #region private fields
        /// <summary>
        /// Starts equal to _acutalWritingFileName, but the two are set independently afterwards;
        /// only this one is restored from XML and compared by isSameAs.
        /// </summary>
        private string _userSelectedFileNameString;
        private string _acutalWritingFileName;
        private bool _isOverwriteFile;
        private bool _isAutoIncrementFileName;
        private bool _isLoggingActive;
        private bool _useDatabase;
        private bool _msgNamesInClearText;
        private bool _signalsInClearText;
        private bool _applyCompressionBLF;
        private bool _hexNumberFormat;
        /// <summary>
        /// _isOkBool, _handle and _hexNumberFormat are never written to or read from XML, so they
        /// keep their constructor or copied values across a save and load.
        /// </summary>
        private bool _isOkBool;
        private int _handle;
        private string _loggingFilePath;
        #endregion

        #region public constructor
        public LoggingSettings(
            string defaultDocPath)
        {
            // A backslash is added before the file name, so a defaultDocPath of Docs gives
            // Docs\LogFile.txt; a path that already ends with a backslash ends up with two.
            _userSelectedFileNameString = defaultDocPath + @"\LogFile.txt";
            _acutalWritingFileName = _userSelectedFileNameString;
            // Auto increment is the only switch turned on by default; the other flags start false,
            // the handle starts at 0 and LOGGINGFILEPATH starts null.
            _isAutoIncrementFileName = true;
        }

        /// <summary>
        /// Copies every field, including the handle and status flag that the XML methods skip;
        /// since all fields are strings or value types, later changes to either object do not show
        /// in the other.
        /// </summary>
        public LoggingSettings(LoggingSettings settings)
        {
            _userSelectedFileNameString = settings._userSelectedFileNameString;
            _acutalWritingFileName = settings._acutalWritingFileName;
            _isOverwriteFile = settings._isOverwriteFile;
            _isAutoIncrementFileName = settings._isAutoIncrementFileName;
            _isLoggingActive = settings._isLoggingActive;
            _useDatabase = settings._useDatabase;
            _msgNamesInClearText = settings._msgNamesInClearText;
            _signalsInClearText = settings._signalsInClearText;
            _applyCompressionBLF = settings._applyCompressionBLF;
            _hexNumberFormat = settings._hexNumberFormat;
            _isOkBool = settings._isOkBool;
            _handle = settings._handle;
            _loggingFilePath = settings._loggingFilePath;
        }


        public bool LoggingActive
        {
            get
            {
                return _isLoggingActive;
            }
            set
            {
                _isLoggingActive = value;
            }
        }

        /// <summary>
        /// Stored and returned as given with no validation; neither the XML methods nor isSameAs
        /// use it.
        /// </summary>
        public int Handle
        {
            get
            {
                return _handle;
            }

            set
            {
                _handle = value;
            }
        }

        /// <summary>
        /// Not saved, loaded or compared, so after a reload it still holds whatever the constructor
        /// or an earlier assignment left.
        /// </summary>
        public string ActualWritingFileName
        {
            get
            {
                return _acutalWritingFileName;
            }

            set
            {
                _acutalWritingFileName = value;
            }
        }

        public string UserSelectedFileName
        {
            get
            {
                return _userSelectedFileNameString;
            }

            set
            {
                _userSelectedFileNameString = value;
            }
        }

        /// <summary>
        /// Source of the file_name_folder element on save; the load does not set it.
        /// </summary>
        public string LOGGINGFILEPATH
        {
            get
            {
                return _loggingFilePath;
            }

            set
            {
                _loggingFilePath = value;
            }
        }

        public bool OverwriteFile
        {
            get
            {
                return _isOverwriteFile;
            }

            set
            {
                _isOverwriteFile = value;
            }
        }

        public bool IsOk
        {
            get
            {
                return _isOkBool;
            }

            set
            {
                _isOkBool = value;
            }
        }

        public bool AutoIncrementFileName
        {
            get
            {
                return _isAutoIncrementFileName;
            }

            set
            {
                _isAutoIncrementFileName = value;
            }
        }

        /// <summary>
        /// Not part of the XML or the comparison, so this option is lost when settings are rebuilt
        /// from XML on a default-constructed object.
        /// </summary>
        public bool HexNumberFormat
        {
            get
            {
                return _hexNumberFormat;
            }

            set
            {
                _hexNumberFormat = value;
            }
        }
        public bool UseDatabase
        {
            get
            {
                return _useDatabase;
            }

            set
            {
                _useDatabase = value;
            }
        }
        public bool MessageNamesInClearText
        {
            get
            {
                return _msgNamesInClearText;
            }

            set
            {
                _msgNamesInClearText = value;
            }
        }
        public bool SignalsInClearText
        {
            get
            {
                return _signalsInClearText;
            }

            set
            {
                _signalsInClearText = value;
            }
        }
        public bool ApplyCompressionBLF
        {
            get
            {
                return _applyCompressionBLF;
            }

            set
            {
                _applyCompressionBLF = value;
            }
        }
        #endregion

        #region Save/Load xml methods
        // serialize info for xml
        public bool ProcessSaveElements(XmlElement myXmlElement, XmlDocument doc)
        {
            // Each flag is written as the lowercase word true or false so the load's ToLower
            // comparison reads it back.
            XmlElement incrementFilename = doc.CreateElement("auto_increment_filename");
            if (_isAutoIncrementFileName)
                incrementFilename.InnerText = "true";
            else incrementFilename.InnerText = "false";
            myXmlElement.AppendChild(incrementFilename);

            XmlElement isLoggingActive = doc.CreateElement("logging_active");
            if (_isLoggingActive)
                isLoggingActive.InnerText = "true";
            else isLoggingActive.InnerText = "false";
            myXmlElement.AppendChild(isLoggingActive);

            // Unlike the flags, this entry carries free text taken from _loggingFilePath.
            XmlElement filepath = doc.CreateElement("file_name_folder");
            filepath.InnerText = _loggingFilePath;
            myXmlElement.AppendChild(filepath);

            XmlElement overwriteFile = doc.CreateElement("over_write_existing_file");
            if (_isOverwriteFile)
                overwriteFile.InnerText = "true";
            else overwriteFile.InnerText = "false";
            myXmlElement.AppendChild(overwriteFile);

            XmlElement msgNamesClearText = doc.CreateElement("long_msg_name");
            if (_msgNamesInClearText)
                msgNamesClearText.InnerText = "true";
            else msgNamesClearText.InnerText = "false";
            myXmlElement.AppendChild(msgNamesClearText);

            XmlElement useAssignedDatabase = doc.CreateElement("use_assoc_database");
            if (_useDatabase)
                useAssignedDatabase.InnerText = "true";
            else useAssignedDatabase.InnerText = "false";
            myXmlElement.AppendChild(useAssignedDatabase);

            XmlElement signalNamesClearText = doc.CreateElement("log_signal_name");
            if (_signalsInClearText)
                signalNamesClearText.InnerText = "true";
            else signalNamesClearText.InnerText = "false";
            myXmlElement.AppendChild(signalNamesClearText);

            XmlElement applyCompressionBlf = doc.CreateElement("apply_compression_blf");
            if (_applyCompressionBLF)
                applyCompressionBlf.InnerText = "true";
            else applyCompressionBlf.InnerText = "false";
            myXmlElement.AppendChild(applyCompressionBlf);

            // Always returns true; the eight elements are appended in this fixed order after any
            // children myXmlElement already has.
            return true;
        }

        // load object state from xml
        public bool ProcessLoadElements(XmlElement myXmlElement)
        {
            // Returns false without changing any field when the element is not named Logging,
            // letting the caller tell a wrong element from a loaded one.
            if (myXmlElement.Name != "Logging") return false;

            // Children are matched by exact name; absent elements leave the current value in
            // place, unknown ones are skipped, and a repeated one is applied again, so the last
            // wins.
            foreach (XmlElement childElement in myXmlElement.ChildNodes)
            {
                #region  auto_increment_filename

                if (childElement.Name == "auto_increment_filename")
                {
                    // Any text other than true in some letter case, such as 1, yes or an empty
                    // element, sets the flag to false instead of throwing.
                    if (childElement.InnerText.ToLower() == "true")
                        _isAutoIncrementFileName = true;
                    else _isAutoIncrementFileName = false;
                }
                #endregion

                #region logging_active

                else if (childElement.Name == "logging_active")
                {
                    if (childElement.InnerText.ToLower() == "true")
                        _isLoggingActive = true;
                    else _isLoggingActive = false;
                }
                #endregion

                #region file_name_folder

                else if (childElement.Name == "file_name_folder")
                {
                    // The folder text saved from LOGGINGFILEPATH lands here in the user-selected
                    // file name; ActualWritingFileName is not updated.
                    _userSelectedFileNameString = childElement.InnerText;
                }
                #endregion

                #region over_write_existing_file

                else if (childElement.Name == "over_write_existing_file")
                {
                    if (childElement.InnerText.ToLower() == "true")
                        _isOverwriteFile = true;
                    else _isOverwriteFile = false;
                }
                #endregion

                #region long_msg_name

                else if (childElement.Name == "long_msg_name")
                {
                    if (childElement.InnerText.ToLower() == "true")
                        _msgNamesInClearText = true;
                    else _msgNamesInClearText = false;
                }
                #endregion

                #region use_assoc_database

                else if (childElement.Name == "use_assoc_database")
                {
                    if (childElement.InnerText.ToLower() == "true")
                        _useDatabase = true;
                    else _useDatabase = false;
                }
                #endregion

                #region log_signal_name

                else if (childElement.Name == "log_signal_name")
                {
                    if (childElement.InnerText.ToLower() == "true")
                        _signalsInClearText = true;
                    else _signalsInClearText = false;
                }
                #endregion

                #region apply_compression_blf

                else if (childElement.Name == "apply_compression_blf")
                {
                    if (childElement.InnerText.ToLower() == "true")
                        _applyCompressionBLF = true;
                    else _applyCompressionBLF = false;
                }
                #endregion

            }// .. foreach
            // Returns true even if no recognised child was found, in which case every field keeps
            // its previous value.
            return true;
        }

        // is same as
        public bool isSameAs(LoggingSettings other)
        {
            // Compares the user-selected file name and the seven flags, exactly the fields
            // ProcessLoadElements restores; the writing file name, path, handle, status and hex
            // format are ignored.
            if (_userSelectedFileNameString != other.UserSelectedFileName)
                return false;
            if (_isOverwriteFile != other._isOverwriteFile)
                return false;
            if (_isAutoIncrementFileName != other._isAutoIncrementFileName)
                return false;
            if (_isLoggingActive != other._isLoggingActive)
                return false;
            if (_useDatabase != other._useDatabase)
                return false;
            if (_msgNamesInClearText != other._msgNamesInClearText)
                return false;
            if (_signalsInClearText != other._signalsInClearText)
                return false;
            if (_applyCompressionBLF != other._applyCompressionBLF)
                return false;
            
            return true;
        }
        #endregion
    }
}
