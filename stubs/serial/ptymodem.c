/* Host-side part of the serial device stand-ins: an LD_PRELOAD library for Mono. A pseudo-terminal
 * (the far end of a socat pair) has no modem lines, so the modem-control ioctls fail on it and
 * Mono's SerialPort does not open. Here TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC still go to the real
 * ioctl first; where that fails on a terminal, they succeed, and TIOCMGET reports the lines that a
 * connected device raises (DSR, CTS, CD) plus the DTR/RTS last set. Every other call is untouched.
 * Build: gcc -shared -fPIC -o ptymodem.so ptymodem.c -ldl   (stubs/serial/devices.sh does it)
 * Use:   LD_PRELOAD=/path/ptymodem.so mono Program.exe */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <termios.h>
#include <unistd.h>

static int lines = TIOCM_DTR | TIOCM_RTS;

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real) real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int rc = real(fd, request, arg);
    if (rc == 0 || !isatty(fd)) return rc;
    switch (request) {
    case TIOCMGET: *(int *)arg = lines | TIOCM_DSR | TIOCM_CTS | TIOCM_CD; return 0;
    case TIOCMSET: lines = *(int *)arg; return 0;
    case TIOCMBIS: lines |= *(int *)arg; return 0;
    case TIOCMBIC: lines &= ~*(int *)arg; return 0;
    }
    return rc;
}
