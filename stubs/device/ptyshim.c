/*
 * Stands in for the modem-control lines of a real serial port (RS-232 / USB adapter).
 *
 * The therapy-device stand-in is reached through a Linux pseudo-terminal pair (socat). A pty has
 * no modem-control lines, so the kernel answers the ioctls TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC
 * with ENOTTY, and Mono's System.IO.Ports.SerialPort.Open() then fails ("Inappropriate ioctl for
 * device") while it sets up DTR/RTS. Loaded with LD_PRELOAD into the mono process, this shim lets
 * those four ioctls succeed on a descriptor where the kernel says ENOTTY: TIOCMGET reports
 * DSR, CTS and CD as set and keeps the DTR/RTS bits the program last set; the set/clear calls
 * update that remembered state. Every other ioctl, and these four on real serial ports, go to
 * the C library unchanged.
 *
 * Build: gcc -shared -fPIC -o libptyshim.so ptyshim.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <termios.h>

static int remembered_lines = TIOCM_DTR | TIOCM_RTS;

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...) = 0;
    va_list ap;
    void *arg;
    int result;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);

    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");

    result = real_ioctl(fd, request, arg);
    if (result == -1 && errno == ENOTTY && arg != 0) {
        int *bits = (int *)arg;
        switch (request) {
        case TIOCMGET:
            *bits = remembered_lines | TIOCM_DSR | TIOCM_CTS | TIOCM_CD;
            errno = 0;
            return 0;
        case TIOCMSET:
            remembered_lines = *bits & (TIOCM_DTR | TIOCM_RTS);
            errno = 0;
            return 0;
        case TIOCMBIS:
            remembered_lines |= *bits & (TIOCM_DTR | TIOCM_RTS);
            errno = 0;
            return 0;
        case TIOCMBIC:
            remembered_lines &= ~(*bits & (TIOCM_DTR | TIOCM_RTS));
            errno = 0;
            return 0;
        }
    }
    return result;
}
