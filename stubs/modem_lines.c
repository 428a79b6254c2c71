/* Stand-in for a serial line's modem-control lines, for the virtual port of stubs/ (a pty).
 * A pty refuses TIOCMGET, TIOCMSET, TIOCMBIS and TIOCMBIC with ENOTTY, so Mono's SerialPort.Open
 * fails on it. Preloaded with LD_PRELOAD, this answers those calls itself when the real ioctl
 * fails that way, and keeps the line bits of each descriptor. It is native because the ioctl
 * that Mono's own helper library makes can only be caught below managed code. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

static int line_bits[1024];

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list args;
    int *bits;
    int result;

    va_start(args, request);
    bits = va_arg(args, int *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, bits);
    if (result == 0 || errno != ENOTTY || fd < 0 || fd >= 1024)
        return result;
    switch (request) {
    case TIOCMGET: *bits = line_bits[fd]; return 0;
    case TIOCMSET: line_bits[fd] = *bits; return 0;
    case TIOCMBIS: line_bits[fd] |= *bits; return 0;
    case TIOCMBIC: line_bits[fd] &= ~*bits; return 0;
    }
    return result;
}
