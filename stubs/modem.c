/* Stand-in for the serial line's modem signals (DTR, RTS, CTS, ...), loaded with LD_PRELOAD.
   Mono's SerialPort.Open sets DTR and RTS, which a pseudo-terminal refuses with ENOTTY. When the
   kernel refuses TIOCMGET, TIOCMSET, TIOCMBIS or TIOCMBIC, the signals are kept in memory here;
   every other request goes to the real ioctl. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

static int sygnaly;

int ioctl(int fd, unsigned long request, ...)
{
    static int (*prawdziwy)(int, unsigned long, void *);
    va_list args;
    va_start(args, request);
    void *arg = va_arg(args, void *);
    va_end(args);
    if (!prawdziwy)
        prawdziwy = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    int wynik = prawdziwy(fd, request, arg);
    if (wynik == -1 && errno == ENOTTY) {
        int *wartosc = arg;
        switch (request) {
        case TIOCMGET: *wartosc = sygnaly; return 0;
        case TIOCMSET: sygnaly = *wartosc; return 0;
        case TIOCMBIS: sygnaly |= *wartosc; return 0;
        case TIOCMBIC: sygnaly &= ~*wartosc; return 0;
        }
    }
    return wynik;
}
