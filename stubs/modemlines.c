/* Stand-in for the modem lines (DTR, RTS, CTS...) that a pty lacks. Mono's SerialPort.Open sets
 * DTR and RTS, which fails on a pty with ENOTTY ("Inappropriate ioctl for device"). Preloaded
 * (LD_PRELOAD), this answers TIOCMGET, TIOCMSET, TIOCMBIS and TIOCMBIC as done where the real
 * call fails with ENOTTY (TIOCMGET reports no line set), and passes every other call on.
 * Build: gcc -shared -fPIC -o modemlines.so modemlines.c -ldl */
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
    int r;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    r = real_ioctl(fd, request, arg);
    if (r < 0 && errno == ENOTTY && (request == TIOCMGET || request == TIOCMSET ||
                                     request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET && arg)
            *(int *)arg = 0;
        errno = 0;
        return 0;
    }
    return r;
}
