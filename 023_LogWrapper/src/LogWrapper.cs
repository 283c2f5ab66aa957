/*
 * Declares bindings into the native CanMsgLogger.dll for writing and reading CAN message log
 * files, along with the integer codes those functions take and return. CML_OpenFile turns a file
 * name, format and mode into an int handle. That handle is passed to the comment, message,
 * error-frame, chip-status and read functions, and finally to CML_CloseFile. CML_CloseLibrary
 * takes no handle.
 */
using System;
using System.Runtime.InteropServices;

namespace LogWrapper
{
    public class LogWrapper
    {
        /// <summary>
        /// Status codes: zero means success and every failure code is negative, down to -11.
        /// </summary>
        public const int CML_ERR_OK = 0;
        public const int CML_ERR_INTERNAL = -1;
        public const int CML_ERR_WRONG_FILE_FORMAT = -2;
        public const int CML_ERR_BAD_LOG = -3;
        public const int CML_ERR_GENERAL = -4;
        public const int CML_ERR_EOF = -5;
        public const int CML_ERR_INVALID_HANDLE = -6;
        public const int CML_ERR_OPENING_FILE = -7;
        public const int CML_ERR_PARAM = -8;
        public const int CML_ERR_NOMEM = -9;
        public const int CML_ERR_RESERVED_1 = -10;
        public const int CML_ERR_RESERVED_2 = -11;

        /// <summary>
        /// The mode values are distinct bits (1, 2, 4).
        /// </summary>
        public const int CML_MODE_READ = 1;
        public const int CML_MODE_WRITE = 2;
        public const int CML_MODE_OVERWRITE = 4;

        public const int CML_FORMAT_ASC = 1;
        public const int CML_FORMAT_CSV = 2;

        /// <summary>
        /// Controller state codes, numbered from 0 (active) to 4 (error).
        /// </summary>
        public const int CML_CS_ACTIVE = 0;
        public const int CML_CS_WARNING = 1;
        public const int CML_CS_PASSIVE = 2;
        public const int CML_CS_BUSOFF = 3;
        public const int CML_CS_ERROR = 4;

        #region P/Invoke

        /// <summary>
        /// File name and comment text go in as char arrays, which CharSet.Auto marshals as UTF-16
        /// on Windows. SetLastError lets Marshal.GetLastWin32Error be read after the call.
        /// </summary>
        [DllImport("CanMsgLogger.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int CML_OpenFile(char[] fileName, int format, int mode);

        [DllImport("CanMsgLogger.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern void CML_CloseLibrary();

        [DllImport("CanMsgLogger.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int CML_CloseFile(int FileHandle);

        [DllImport("CanMsgLogger.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int CML_LogComment(int FileHandle, char[] Comment);

        /// <summary>
        /// Each bool is marshalled as a 4-byte Win32 BOOL by default. The dlc value and the data
        /// array are passed separately.
        /// </summary>
        [DllImport("CanMsgLogger.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int CML_LogCanMessage(int FileHandle, double timeStamp, Int16 channel, int msgId, bool isExtended, bool isTx, bool isRtr, byte dlc, byte[] data, bool isFdChannel, bool isFdFormat, bool isBitRateSwitch, bool isErrorStateIndicator);

        [DllImport("CanMsgLogger.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int CML_LogErrorFrame(int handle, double timeStamp, Int16 channel, bool isFdChannel, int chipCode);

        [DllImport("CanMsgLogger.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern int CML_LogChipStatus(int handle, double timeStamp, Int16 channel, Int16 code, int txErrCount, int rxErrCount);

        /// <summary>
        /// The native call fills every ref argument. Because data is passed by reference to its
        /// buffer, the caller must allocate it before the call.
        /// </summary>
        [DllImport("CanMsgLogger.dll", CharSet = CharSet.Auto)]
        public static extern int CML_ReadNextMessage(int FileHandle, ref double timeStamp, ref Int16 channel, ref int msgId, ref bool isExtended, ref bool isTx, ref bool isRtr, ref int dlc, byte[] data, ref bool errorFrame, ref bool isFdChannel, ref bool isFdFormat, ref bool isBitRateSwitch, ref bool isErrorStateIndicator);

        #endregion
    }


}
