/* Simulated electronic target: the device that the target driver stand-in (aptarget.c) talks to.
 * It listens on 127.0.0.1:PORT (-p PORT), or makes a pty linked as a serial port name (-s NAME,
 * e.g. /dev/ttyS9). It answers each "?" with "A <address>" and, from the first "?" on, sends the
 * lines of the shots file (or stdin), one each interval, e.g. "S 159 159 1 64".
 * usage: simtarget [-a address] [-i interval_ms] (-p port | -s name) [shots-file] */
#define _GNU_SOURCE
#include <arpa/inet.h>
#include <fcntl.h>
#include <netinet/in.h>
#include <poll.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/socket.h>
#include <sys/time.h>
#include <termios.h>
#include <unistd.h>

static int address = 1;
static int interval = 1000;
static FILE *shots;
static int started;
static long long next_shot;

static long long now_ms(void)
{
    struct timeval tv;
    gettimeofday(&tv, NULL);
    return (long long)tv.tv_sec * 1000 + tv.tv_usec / 1000;
}

/* Talks to one connection until it closes. */
static void session(int fd)
{
    char buf[256], line[256], answer[32];
    struct pollfd p;
    int i, n;
    p.fd = fd;
    p.events = POLLIN;
    for (;;) {
        if (poll(&p, 1, 20) > 0) {
            n = (int)read(fd, buf, sizeof buf);
            if (n <= 0) return;
            for (i = 0; i < n; i++) {
                if (buf[i] != '?') continue;
                usleep(300000); /* a device answers after its radio round trip, not at once */
                n = snprintf(answer, sizeof answer, "A %d\n", address);
                if (write(fd, answer, (size_t)n) != n) return;
                if (!started) next_shot = now_ms() + interval;
                started = 1;
                break;
            }
        }
        if (started && shots && now_ms() >= next_shot) {
            next_shot = now_ms() + interval;
            if (!fgets(line, sizeof line, shots)) {
                shots = NULL;
                continue;
            }
            line[strcspn(line, "\r\n")] = 0;
            strcat(line, "\n");
            if (write(fd, line, strlen(line)) < 0) return;
        }
    }
}

int main(int argc, char **argv)
{
    int opt, port = 0, s, c, one = 1;
    const char *serial = NULL;
    struct sockaddr_in a;
    struct termios t;
    while ((opt = getopt(argc, argv, "a:i:p:s:")) != -1) {
        if (opt == 'a') address = atoi(optarg);
        else if (opt == 'i') interval = atoi(optarg);
        else if (opt == 'p') port = atoi(optarg);
        else if (opt == 's') serial = optarg;
        else return 2;
    }
    shots = optind < argc && strcmp(argv[optind], "-") != 0 ? fopen(argv[optind], "r") : stdin;
    if (!shots) return perror("shots"), 1;
    setvbuf(stdout, NULL, _IONBF, 0);
    if (serial) {
        int m = posix_openpt(O_RDWR | O_NOCTTY);
        if (m < 0 || grantpt(m) != 0 || unlockpt(m) != 0) return perror("pty"), 1;
        /* Keeping the other side open keeps reads from failing while the program has it closed. */
        s = open(ptsname(m), O_RDWR | O_NOCTTY);
        tcgetattr(s, &t);
        cfmakeraw(&t);
        tcsetattr(s, TCSANOW, &t);
        unlink(serial);
        if (symlink(ptsname(m), serial) != 0) return perror(serial), 1;
        printf("serial %s\n", serial);
        session(m);
        unlink(serial);
        return 0;
    }
    s = socket(AF_INET, SOCK_STREAM, 0);
    setsockopt(s, SOL_SOCKET, SO_REUSEADDR, &one, sizeof one);
    memset(&a, 0, sizeof a);
    a.sin_family = AF_INET;
    a.sin_port = htons((unsigned short)port);
    a.sin_addr.s_addr = htonl(INADDR_LOOPBACK);
    if (bind(s, (struct sockaddr *)&a, sizeof a) != 0 || listen(s, 1) != 0) return perror("listen"), 1;
    printf("listening 127.0.0.1:%d\n", port);
    while ((c = accept(s, NULL, NULL)) >= 0) {
        session(c);
        close(c);
    }
    return 0;
}
