/*
 * Stand-in for winmm.dll (Windows multimedia timer resolution), as the log player (022) calls it:
 * timeBeginPeriod/timeEndPeriod. Linux sleeps already have a resolution of well under 1 ms, so
 * there is nothing to set; each call checks its period and keeps the requests paired like Windows.
 */
#define TIMERR_NOERROR 0
#define TIMERR_NOCANDO 97

static int requests;

unsigned int timeBeginPeriod(unsigned int uPeriod)
{
    if (uPeriod == 0)
        return TIMERR_NOCANDO;
    __sync_fetch_and_add(&requests, 1);
    return TIMERR_NOERROR;
}

unsigned int timeEndPeriod(unsigned int uPeriod)
{
    if (uPeriod == 0 || __sync_fetch_and_sub(&requests, 1) <= 0) {
        __sync_fetch_and_add(&requests, 1);
        return TIMERR_NOCANDO;
    }
    return TIMERR_NOERROR;
}
