/* Stand-in for the modem lines (DTR, RTS, CTS, ...) that a pseudo-terminal lacks.
   Preloaded into Mono (LD_PRELOAD), it answers the four modem-line ioctls with success where
   the device refuses them with ENOTTY, so SerialPort.Open works on a pty. Every other call,
   and these on a real serial port, goes to the C library unchanged. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list ap;
    void *arg;
    int result;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, arg);
    if (result == -1 && errno == ENOTTY &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET)
            *(int *)arg = 0; /* no line is up */
        return 0;
    }
    return result;
}
