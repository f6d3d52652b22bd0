/* Stand-in for a serial cable's modem lines on a pseudo-terminal, preloaded with LD_PRELOAD.
 * Mono's SerialPort.Open sets RTS (and DTR) and fails on a pty, which has no modem lines:
 * where the kernel answers ENOTTY to TIOCMGET, TIOCMSET, TIOCMBIS or TIOCMBIC, this lets the
 * call succeed (TIOCMGET giving 0). Every other call, and every real port, is left as it is. */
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
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        return 0;
    }
    return result;
}
