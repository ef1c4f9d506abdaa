/*
 * ptymodem: stands in for the modem lines (DTR, RTS, CTS, DSR, CD) of a real
 * serial port, so that MB-Comm can run under Mono against the device stand-in
 * on a pseudo-terminal.
 *
 * Mono's SerialPort.Open() sets DTR/RTS with ioctl(TIOCMGET/TIOCMSET), and
 * DsrHolding/CtsHolding/CDHolding read them with TIOCMGET; a pty refuses these
 * with ENOTTY ("Inappropriate ioctl for device").  Preloaded, this library
 * answers TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC itself for pty slaves (character
 * devices of major 136-143, i.e. /dev/pts/N) from a per-fd line state, and
 * fakes TIOCGSERIAL/TIOCSSERIAL, which Mono uses for non-standard baud rates.
 * The input lines CTS, DSR and CD are always on, so the port looks live; the
 * output lines DTR and RTS start on (as a real port's open raises them) and
 * keep what the program sets.  Every other ioctl and every other fd goes to
 * the real ioctl.
 *
 * Build: gcc -shared -fPIC -o libptymodem.so ptymodem.c -ldl
 * Use:   LD_PRELOAD=/path/to/libptymodem.so mono MBComm.exe
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdarg.h>
#include <string.h>
#include <sys/ioctl.h>
#include <sys/stat.h>
#include <sys/sysmacros.h>
#include <linux/serial.h>

#define MAX_FDS 4096
#define LINES_IN  (TIOCM_CTS | TIOCM_DSR | TIOCM_CD)
#define LINES_OUT (TIOCM_DTR | TIOCM_RTS)
#define LINES_INITIAL (TIOCM_DTR | TIOCM_RTS | LINES_IN)

/* Lines per fd; the input lines are always in, so 0 means not yet seen (fresh). */
static unsigned int lines[MAX_FDS];

static int (*real_ioctl)(int, unsigned long, ...);
static int (*real_close)(int);

static int is_pty_slave(int fd)
{
    struct stat st;
    if (fd < 0 || fd >= MAX_FDS || fstat(fd, &st) != 0 || !S_ISCHR(st.st_mode))
        return 0;
    return major(st.st_rdev) >= 136 && major(st.st_rdev) <= 143;
}

static int modem_ioctl(int fd, unsigned long req, int *arg)
{
    unsigned int state = __atomic_load_n(&lines[fd], __ATOMIC_SEQ_CST);
    if (!state)
        state = LINES_INITIAL;
    switch (req) {
    case TIOCMGET: *arg = (int)state; return 0;
    case TIOCMSET: state = (state & ~LINES_OUT) | ((unsigned int)*arg & LINES_OUT); break;
    case TIOCMBIS: state |= (unsigned int)*arg & LINES_OUT; break;
    case TIOCMBIC: state &= ~((unsigned int)*arg & LINES_OUT); break;
    }
    __atomic_store_n(&lines[fd], state | LINES_IN, __ATOMIC_SEQ_CST);
    return 0;
}

int ioctl(int fd, unsigned long req, ...)
{
    va_list ap;
    void *arg;
    va_start(ap, req);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");

    switch (req) {
    case TIOCMGET: case TIOCMSET: case TIOCMBIS: case TIOCMBIC:
        if (arg && is_pty_slave(fd))
            return modem_ioctl(fd, req, (int *)arg);
        break;
    case TIOCGSERIAL:
        if (arg && is_pty_slave(fd)) {
            struct serial_struct *ser = arg;
            memset(ser, 0, sizeof *ser);
            ser->type = PORT_16550A;
            ser->line = fd;
            ser->baud_base = 115200;
            ser->xmit_fifo_size = 16;
            return 0;
        }
        break;
    case TIOCSSERIAL:
        if (arg && is_pty_slave(fd))
            return 0;
        break;
    }
    return real_ioctl(fd, req, arg);
}

/* A fresh open raises DTR/RTS again, as on a real port: forget the fd's lines on close. */
int close(int fd)
{
    if (!real_close)
        real_close = (int (*)(int))dlsym(RTLD_NEXT, "close");
    if (fd >= 0 && fd < MAX_FDS)
        __atomic_store_n(&lines[fd], 0u, __ATOMIC_SEQ_CST);
    return real_close(fd);
}
