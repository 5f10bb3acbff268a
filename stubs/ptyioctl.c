/* Stand-in for a serial cable's modem-control lines, for tests and hand runs only: an
   LD_PRELOAD library that lets Mono's SerialPort open one end of a socat pseudo-terminal
   pair. A pty refuses the modem-control ioctls (TIOCMGET/TIOCMBIS/TIOCMBIC/TIOCMSET) with
   ENOTTY; here they succeed instead, TIOCMGET reporting no lines raised. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real)
        real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int r = real(fd, request, arg);
    if (r == -1 && errno == ENOTTY && (request == TIOCMGET || request == TIOCMBIS
            || request == TIOCMBIC || request == TIOCMSET)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        return 0;
    }
    return r;
}
