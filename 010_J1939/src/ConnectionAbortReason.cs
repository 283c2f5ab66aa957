/*
 * Numeric codes for why a multi-packet transport connection is aborted.
 */
namespace J1939
{
	enum ConnectionAbortReason
	{
		MultipleSession = 1,
		OutOfResource = 2,
		Timeout = 3,
	}
}
