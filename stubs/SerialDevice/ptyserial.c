/*
 * Part of the stand-in for a measuring device on a serial port (see dqdevice.py).
 *
 * Mono's SerialPort sets the DTR and RTS lines when it opens a port. The stand-in device is on a
 * pseudo-terminal, which has no modem lines, so the kernel refuses those ioctls and the open
 * fails. Preloaded into the program (LD_PRELOAD=.../libptyserial.so), this library makes the
 * modem-line ioctls that a terminal refuses succeed with no line set. All other calls, and all
 * calls on real serial ports, go through unchanged.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <stddef.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list args;
    void *arg;
    int result;

    va_start(args, request);
    arg = va_arg(args, void *);
    va_end(args);

    if (real_ioctl == NULL)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, arg);
    if (result == -1 && errno == ENOTTY &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET && arg != NULL)
            *(int *)arg = 0;
        return 0;
    }
    return result;
}
