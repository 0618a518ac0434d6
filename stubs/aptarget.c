/* Stand-in for the target driver (Aptarget.dll), built as libaptarget.so and mapped in by the
 * dllmap of ATarget.exe.config under Mono. It talks to the device in text lines over a serial tty
 * or TCP: "?" asks for the address, the device answers
 * "A <address>" and reports each shot as "S <x> <y> <gun> <hit> [<address of the sending target>]". */
#include <arpa/inet.h>
#include <errno.h>
#include <fcntl.h>
#include <linux/serial.h>
#include <netinet/in.h>
#include <poll.h>
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/ioctl.h>
#include <sys/socket.h>
#include <termios.h>
#include <unistd.h>

#define BUF 8192

static int fd = -1;          /* the open serial tty or socket */
static int connected;        /* the socket's connect has finished */
static int searching;        /* HledaniTerce(1): only answers are handed out */
static int address = -1;     /* the address the device announced */
static int handed;           /* PrislySouradnice was called since the last SouradniceJsouOK */
static char in[BUF];         /* bytes read and not yet handed out */
static int len;
static char logbuf[65536];
static size_t loglen;
static pthread_mutex_t loglock = PTHREAD_MUTEX_INITIALIZER;

static void close_fd(void)
{
    /* Output that a port without a device cannot send is dropped, so close does not wait. */
    if (fd >= 0) tcflush(fd, TCIOFLUSH);
    if (fd >= 0) close(fd);
    fd = -1;
    connected = 0;
    len = 0;
}

static speed_t speed(int baud)
{
    switch (baud) {
    case 110: return B110;
    case 300: return B300;
    case 1200: return B1200;
    case 2400: return B2400;
    case 4800: return B4800;
    case 9600: return B9600;
    case 19200: return B19200;
    case 38400: return B38400;
    case 115200: return B115200;
    default: return B57600;
    }
}

int OpenConnection(const char *name, int baudrate, int xysize)
{
    struct termios t;
    struct serial_struct ss;
    (void)xysize;
    close_fd();
    fd = open(name, O_RDWR | O_NOCTTY | O_NONBLOCK);
    if (fd < 0) return 0;
    /* A UART without a device never sends its output; close must not wait for it. */
    if (ioctl(fd, TIOCGSERIAL, &ss) == 0) {
        ss.closing_wait = ASYNC_CLOSING_WAIT_NONE;
        ioctl(fd, TIOCSSERIAL, &ss);
    }
    if (tcgetattr(fd, &t) != 0) {
        close_fd();
        return 0;
    }
    cfmakeraw(&t);
    cfsetispeed(&t, speed(baudrate));
    cfsetospeed(&t, speed(baudrate));
    if (tcsetattr(fd, TCSANOW, &t) != 0) {
        close_fd();
        return 0;
    }
    connected = 1;
    return 1;
}

int OpenIPConnection(const char *ip, int port, int xysize)
{
    struct sockaddr_in a;
    (void)xysize;
    close_fd();
    memset(&a, 0, sizeof a);
    a.sin_family = AF_INET;
    a.sin_port = htons((unsigned short)port);
    if (inet_pton(AF_INET, ip, &a.sin_addr) != 1) return 0;
    fd = socket(AF_INET, SOCK_STREAM, 0);
    if (fd < 0) return 0;
    fcntl(fd, F_SETFL, O_NONBLOCK);
    if (connect(fd, (struct sockaddr *)&a, sizeof a) == 0) {
        connected = 1;
    } else if (errno != EINPROGRESS) {
        close_fd();
        return 0;
    }
    return 1;
}

int CloseConnection(void)
{
    close_fd();
    return 1;
}

int CloseIPConnection(void)
{
    close_fd();
    return 1;
}

int JeSpojeni(void)
{
    struct pollfd p;
    int err = 0;
    socklen_t l = sizeof err;
    if (fd < 0) return 0;
    if (!connected) {
        p.fd = fd;
        p.events = POLLOUT;
        if (poll(&p, 1, 0) == 1 && getsockopt(fd, SOL_SOCKET, SO_ERROR, &err, &l) == 0 && err == 0)
            connected = 1;
    }
    return connected;
}

int HledaniTerce(int hledat)
{
    searching = hledat;
    return 1;
}

static int send_query(void)
{
    if (fd < 0 || !connected) return 0;
    return write(fd, "?\n", 2) == 2;
}

int VysliDotazAdresa(void) { return send_query(); }

int VysliIPDotazAdresa(void) { return send_query(); }

/* Removes the bytes from start to end from the input. */
static void drop(int start, int end)
{
    memmove(in + start, in + end, (size_t)(len - end));
    len -= end - start;
}

int PrislySouradnice(int *ok, int *x, int *y, int *gun, int *target, int *hit, int index)
{
    int start = 0, end, n, a, f[5];
    char line[256];
    (void)index;
    handed = 1;
    *ok = 0;
    *gun = -1;
    if (fd >= 0 && connected && len < BUF) {
        n = (int)read(fd, in + len, (size_t)(BUF - len));
        if (n > 0) len += n;
    }
    /* The first complete line that may be handed out now; shots wait while searching. */
    while (start < len) {
        char *nl = memchr(in + start, '\n', (size_t)(len - start));
        if (!nl) break;
        end = (int)(nl - in) + 1;
        n = end - start < (int)sizeof line ? end - start : (int)sizeof line - 1;
        memcpy(line, in + start, (size_t)n);
        line[n] = 0;
        if (sscanf(line, " A %d", &a) == 1) {
            drop(start, end);
            address = a;
            *ok = 1;
            *target = a;
            return 1;
        }
        if (!searching && (n = sscanf(line, " S %d %d %d %d %d", &f[0], &f[1], &f[2], &f[3], &f[4])) >= 4) {
            drop(start, end);
            *ok = 1;
            *x = f[0];
            *y = f[1];
            *gun = f[2];
            *hit = f[3];
            *target = n == 5 ? f[4] : address;
            return 1;
        }
        if (searching && line[strspn(line, " \t")] == 'S') {
            start = end;
            continue;
        }
        drop(start, end); /* an unknown line */
    }
    *target = address;
    return 0;
}

/* Readings that come while the program reads none (STOP) are taken as done and dropped. */
int SouradniceJsouOK(void)
{
    if (!handed && !searching && fd >= 0 && connected) {
        while (read(fd, in, BUF) > 0) {
        }
        len = 0;
    }
    handed = 0;
    return 1;
}

int KontrolaAdresyTerce(int adresa)
{
    return adresa == -1 || adresa == address;
}

int WriteLogBuff(int diagnostika, const char *t1)
{
    size_t n;
    if (!diagnostika || !t1) return 0;
    n = strnlen(t1, 4096);
    pthread_mutex_lock(&loglock);
    if (loglen + n + 2 <= sizeof logbuf) {
        memcpy(logbuf + loglen, t1, n);
        loglen += n;
        logbuf[loglen++] = '\n';
    }
    pthread_mutex_unlock(&loglock);
    return 1;
}

int FlushLog(int diagnostika, const char *jmenolog)
{
    char name[300];
    FILE *f;
    if (!diagnostika || !jmenolog) return 0;
    snprintf(name, sizeof name, "%.*s.log", (int)strnlen(jmenolog, 256), jmenolog);
    pthread_mutex_lock(&loglock);
    f = fopen(name, "a");
    if (f) {
        fwrite(logbuf, 1, loglen, f);
        fclose(f);
        loglen = 0;
    }
    pthread_mutex_unlock(&loglock);
    return f != NULL;
}
