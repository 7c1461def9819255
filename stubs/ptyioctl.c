/*
 * Stand-in for a serial port's modem lines, preloaded (LD_PRELOAD) into the program when its
 * printer port is a pseudo-terminal (the printer stand-in). Mono's SerialPort.Open sets DTR and
 * RTS with TIOCMGET/TIOCMSET, which a pseudo-terminal refuses with ENOTTY; here those two succeed
 * on it, and every other call goes on to the real ioctl.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list args;
    void *argument;
    int result;
    va_start(args, request);
    argument = va_arg(args, void *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, argument);
    if (result < 0 && errno == ENOTTY && (request == TIOCMGET || request == TIOCMSET)) {
        if (request == TIOCMGET)
            *(int *)argument = 0;
        result = 0;
    }
    return result;
}
