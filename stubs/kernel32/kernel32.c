/*
 * Stand-in for the Windows system library kernel32.dll, with the calls the drivers and the
 * logger make: WaitForSingleObject (Kvaser and Vector receive loops), the event calls behind the
 * Vector stand-in's notification handle, and GetNativeSystemInfo (Lormetro.Util.SysWrapper).
 * Event handles are Linux eventfd descriptors; the canlib32 stand-in hands out the same kind.
 * A successful wait consumes the signal, as an auto-reset event does.
 */
#include <errno.h>
#include <poll.h>
#include <stdint.h>
#include <sys/eventfd.h>
#include <unistd.h>

#define WAIT_OBJECT_0 0
#define WAIT_TIMEOUT 258
#define WAIT_FAILED 0xFFFFFFFFu
#define INFINITE 0xFFFFFFFFu

/* The callers declare the handle as a 32-bit int, so it is taken as one. */
unsigned int WaitForSingleObject(int handle, unsigned int timeout)
{
    struct pollfd p = { handle, POLLIN, 0 };
    int r;
    /* A signal (Mono stops threads with them) breaks off the poll; a Windows wait goes on. */
    do
        r = poll(&p, 1, timeout == INFINITE ? -1 : (int)timeout);
    while (r < 0 && errno == EINTR);
    if (r == 0)
        return WAIT_TIMEOUT;
    if (r < 0 || (p.revents & POLLNVAL))
        return WAIT_FAILED;
    uint64_t count;
    if (read(handle, &count, sizeof count) != sizeof count)
        return WAIT_FAILED;
    return WAIT_OBJECT_0;
}

intptr_t CreateEventA(void *attributes, int manualReset, int initialState, const char *name)
{
    (void)attributes; (void)manualReset; (void)name;
    int fd = eventfd(initialState ? 1 : 0, EFD_NONBLOCK | EFD_CLOEXEC);
    return fd < 0 ? 0 : fd;
}

int SetEvent(intptr_t handle)
{
    uint64_t one = 1;
    return write((int)handle, &one, sizeof one) == sizeof one;
}

int CloseHandle(intptr_t handle)
{
    return close((int)handle) == 0;
}

/* SYSTEM_INFO as Windows lays it out. */
typedef struct {
    uint16_t wProcessorArchitecture;
    uint16_t wReserved;
    uint32_t dwPageSize;
    void *lpMinimumApplicationAddress;
    void *lpMaximumApplicationAddress;
    uintptr_t dwActiveProcessorMask;
    uint32_t dwNumberOfProcessors;
    uint32_t dwProcessorType;
    uint32_t dwAllocationGranularity;
    uint16_t wProcessorLevel;
    uint16_t wProcessorRevision;
} SYSTEM_INFO;

void GetNativeSystemInfo(SYSTEM_INFO *info)
{
    long n = sysconf(_SC_NPROCESSORS_ONLN);
    if (n < 1)
        n = 1;
#if defined(__x86_64__)
    info->wProcessorArchitecture = 9;       /* AMD64 */
    info->dwProcessorType = 8664;
#elif defined(__i386__)
    info->wProcessorArchitecture = 0;       /* INTEL */
    info->dwProcessorType = 586;
#else
    info->wProcessorArchitecture = 0xFFFF;  /* UNKNOWN */
    info->dwProcessorType = 0;
#endif
    info->wReserved = 0;
    info->dwPageSize = (uint32_t)sysconf(_SC_PAGESIZE);
    info->lpMinimumApplicationAddress = (void *)0x10000;
    info->lpMaximumApplicationAddress = (void *)(uintptr_t)(sizeof(void *) == 8 ? 0x7FFFFFFEFFFFull : 0x7FFEFFFFu);
    info->dwActiveProcessorMask = n >= (long)(8 * sizeof(uintptr_t)) ? ~(uintptr_t)0 : (((uintptr_t)1 << n) - 1);
    info->dwNumberOfProcessors = (uint32_t)n;
    info->dwAllocationGranularity = 65536;
    info->wProcessorLevel = 6;
    info->wProcessorRevision = 0;
}
