/* Stand-in for the COM port's driver on this machine: an LD_PRELOAD library that lets Mono's
 * SerialPort use the pseudo-terminal behind which the controller stand-in runs.
 * On a terminal whose modem-line ioctls (DTR, RTS) fail with ENOTTY, those ioctls succeed, and
 * that terminal becomes the port. After FIONREAD finds the port empty, the next poll on it
 * answers at once, so ReadExisting returns "" as it does on Windows instead of waiting for a
 * byte. Other files, terminals and programs are left as they are. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <poll.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <unistd.h>

static int port_fd = -1;   /* the terminal opened as the port */
static int empty_fd = -1;  /* the port, when FIONREAD last found it empty */

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");

    int result = real_ioctl(fd, request, arg);
    int modem = request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC;
    if (result == -1 && errno == ENOTTY && modem && isatty(fd)) {
        if (request == TIOCMGET)
            *(int *)arg = TIOCM_DTR | TIOCM_RTS | TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
        port_fd = fd;
        return 0;
    }
    if (result == 0 && request == FIONREAD && fd == port_fd && *(int *)arg == 0)
        empty_fd = fd;
    return result;
}

int poll(struct pollfd *fds, nfds_t nfds, int timeout)
{
    static int (*real_poll)(struct pollfd *, nfds_t, int);
    if (!real_poll)
        real_poll = (int (*)(struct pollfd *, nfds_t, int))dlsym(RTLD_NEXT, "poll");

    if (nfds == 1 && fds[0].fd == empty_fd && empty_fd != -1) {
        empty_fd = -1;
        fds[0].revents = POLLIN;
        return 1;
    }
    return real_poll(fds, nfds, timeout);
}

int close(int fd)
{
    static int (*real_close)(int);
    if (!real_close)
        real_close = (int (*)(int))dlsym(RTLD_NEXT, "close");

    if (fd == port_fd)
        port_fd = empty_fd = -1;
    return real_close(fd);
}
