/*
 * Part of the GPS receiver stand-in: the modem control lines (DTR, RTS, ...) of its serial
 * cable. A pseudo-terminal has none, and Mono's SerialPort.Open sets them, which fails on a
 * pty with ENOTTY. Preloaded into the program (LD_PRELOAD=libptyline.so), this keeps the line
 * state for TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC where the device answers ENOTTY; every other
 * ioctl goes through unchanged.
 *
 * Build: gcc -shared -fPIC -o libptyline.so ptyline.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

static int lines;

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
    if (r < 0 && errno == ENOTTY) {
        int *bits = arg;
        switch (request) {
        case TIOCMGET: *bits = lines; return 0;
        case TIOCMSET: lines = *bits; return 0;
        case TIOCMBIS: lines |= *bits; return 0;
        case TIOCMBIC: lines &= ~*bits; return 0;
        }
    }
    return r;
}
