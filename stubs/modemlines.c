/* Stand-in for the modem lines (DTR, RTS) of the LED controller board's USB serial port.
 * Preloaded (LD_PRELOAD) into Mono: a pseudo-terminal has no modem-control ioctls, so
 * SerialPort.Open and DtrEnable/RtsEnable fail on the controller stand-in's pty. For those
 * four requests only, a call that fails with ENOTTY is answered as a success. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    va_list args;
    void *arg;
    int result;

    va_start(args, request);
    arg = va_arg(args, void *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, arg);
    if (result == -1 && errno == ENOTTY &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC))
        return 0;
    return result;
}
