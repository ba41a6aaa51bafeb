/* Stand-in support for the serial port: Mono's SerialPort asks a port for its modem lines
 * (TIOCMGET, TIOCMSET, TIOCMBIS, TIOCMBIC) when it opens it, and a pseudo-terminal answers ENOTTY.
 * Preloaded with LD_PRELOAD, this answers those four requests with success where the real call
 * gives ENOTTY, so that the program can open the pseudo-terminal of the instrument stand-in.
 * Every other call goes to the real ioctl unchanged. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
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
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, arg);
    if (result == -1 && errno == ENOTTY &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        return 0;
    }
    return result;
}
