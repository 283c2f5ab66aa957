/*
 * Status codes from the native driver calls: zero is success, and each error is a negative value
 * from -1 to -31. ReadLoop stops on INVHANDLE, HARDWARE or INTERNAL, builds a frame only on
 * castorOK, and passes over other codes.
 */
namespace CastorUSBLib
{
	public enum canStatus
	{
		castorOK                          =    0,
		castorERR_PARAM                   =   -1,
		castorERR_NOMSG                   =   -2,
		castorERR_NOTFOUND                =   -3,
		castorERR_NOMEM                   =   -4,
		castorERR_NOCHANNELS              =   -5,
		castorERR_CHANNEL_NOT_OPENED      =   -6,
		/// <summary>
		/// ReadLoop treats this as routine and simply polls again.
		/// </summary>
		castorERR_TIMEOUT                 =   -7,
		castorERR_NOTINITIALIZED          =   -8,
		castorERR_NOHANDLES               =   -9,
		castorERR_INVHANDLE               =  -10,
		castorERR_DRIVER                  =  -11,
		castorERR_TXBUFOFL                =  -12,
		castorERR_HARDWARE                =  -13,
		castorERR_DYNALOAD                =  -14,
		castorERR_DYNALIB                 =  -15,
		castorERR_DYNAINIT                =  -16,
		castorERR_NOT_SUPPORTED           =  -17,
		castorERR_ALREADY_OPEN            =  -18,
		castorERR_THREADS_BLOCKING         =  -19,
		castorERR_RESERVED_4              =  -20,
		castorERR_DRIVERLOAD              =  -21,
		castorERR_DRIVERFAILED            =  -22,
		castorERR_RESERVED_5              =  -23,
		castorERR_NOHARDWARE              =  -24,
		castorERR_LICENSE                 =  -25,
		castorERR_INTERNAL                =  -26,
		castorERR_NO_ACCESS               =  -27,
		castorERR_NOT_IMPLEMENTED         =  -28,
		castorERR_OTHER                   =  -29,

		castorERR_INVBUSSSPEED            =  -30,

		/// <summary>
		/// ReadLoop sets its status to this before its first read.
		/// </summary>
		castorERR__RESERVED               =  -31
	} // end enum canStatus
} // end namespace CastorUSBLib
