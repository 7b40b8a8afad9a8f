/* Stand-in for the satellite modem, which cannot be had here: `modem N SATS` is the modem on COM
   port N with SATS satellites in view. It makes a pseudo-terminal, links it as $M10_PORTS/COM<N>
   (M10_PORTS defaults to /tmp) and answers the program's frames (frame.h) on it. A line
   `NAME: TEXT` on its standard input is a message from NAME for the program; a message from the
   program is printed as `to ADDRESS: BODY` when a satellite is in view, and held otherwise. It ends,
   removing the link, when its standard input closes. */
#define _GNU_SOURCE
#include <fcntl.h>
#include <stdio.h>
#include <stdlib.h>
#include <termios.h>
#include "frame.h"

#define REQ_STATUS_PACKET 16
#define LLA_NO_ERROR 0
#define LLA_INVALID_CHECKSUM 2
#define SNDING_MSG 1

static int sats;
static int held;                  /* messages waiting to be sent */
static unsigned char active_ref;  /* mha_ref_num of the oldest of them */
static char *incoming[255];       /* messages waiting to be received, oldest first */
static int n_in, in_sent;         /* of them, the first in_sent went out and await an ack */
static unsigned char awaiting[4096];  /* the packet types sent that await an ack, oldest first */
static int n_await;

static void send_packet(int fd, int type, const unsigned char *f, size_t n)
{
    frame_write(fd, type, f, n);
    if (n_await < (int)sizeof awaiting)
        awaiting[n_await++] = type;
}

static void acked(void)
{
    if (n_await == 0)
        return;
    if (awaiting[0] == SCT_MESSAGE && in_sent > 0) {
        free(incoming[0]);
        memmove(incoming, incoming + 1, --n_in * sizeof *incoming);
        in_sent--;
    }
    memmove(awaiting, awaiting + 1, --n_await);
}

/* The status packet, then the oldest incoming message not sent yet. */
static void status(int fd, unsigned char gwy_id)
{
    unsigned char f[8 + 2 * 255];
    size_t n = 0;
    f[n++] = 0;
    f[n++] = held ? SNDING_MSG : 0;
    f[n++] = held ? active_ref : 0;
    f[n++] = gwy_id;
    f[n++] = sats;
    f[n++] = sats;
    for (int i = 1; i <= sats; i++) {
        f[n++] = i;
        f[n++] = 0;
    }
    f[n++] = n_in;
    f[n++] = held;
    send_packet(fd, STATUS, f, n);
    if (in_sent < n_in) {
        static unsigned char m[FRAME_MAX];
        const char *line = incoming[in_sent++], *text = strstr(line, ": ") + 2;
        size_t name = text - 2 - line, body = strlen(text);
        if (name > 255)
            name = 255;
        if (body > FRAME_MAX - 6 - 9 - name - 2)
            body = FRAME_MAX - 6 - 9 - name - 2;
        n = 0;
        m[n++] = 1;  /* user data */
        m[n++] = 0;  /* subport */
        m[n++] = 0;  /* no subject */
        m[n++] = 0;  /* IA5TEXT */
        m[n++] = name;
        memcpy(m + n, line, name);
        n += name;
        m[n++] = 0;
        m[n++] = 0;
        memcpy(m + n, text, body);
        send_packet(fd, SCT_MESSAGE, m, n + body);
    }
}

static void message(const unsigned char *f, size_t n)
{
    const unsigned char *p = f + 13, *end = f + n - 2, *z;
    char to[256 * 51] = "";
    for (int i = 0; i < f[12] && p + 2 < end && (z = memchr(p + 2, 0, end - p - 2)); i++, p = z + 1)
        snprintf(to + strlen(to), sizeof to - strlen(to), "%s%s", i ? ", " : "", p + 2);
    if (p < end && (z = memchr(p, 0, end - p)))
        p = z + 1;
    if (sats > 0)
        printf("to %s: %.*s\n", to, (int)(end - p), p);
    else if (held++ == 0)
        active_ref = f[11];
}

static void answer(int fd, const unsigned char *f, long n)
{
    unsigned char status_code = n < 0 ? LLA_INVALID_CHECKSUM : LLA_NO_ERROR;
    if (n > 0 && f[1] == LINK_LEVEL_ACK) {
        acked();
        return;
    }
    frame_write(fd, LINK_LEVEL_ACK, &status_code, 1);
    if (n < 0)
        return;
    if (f[1] == CONFIGURATION_COMMAND) {
        n_await = in_sent = 0;
        puts("reset");
    } else if (f[1] == COMMUNICATIONS_COMMAND && n >= 13 && f[5] == REQ_STATUS_PACKET)
        status(fd, f[10]);
    else if (f[1] == SCO_MESSAGE && n >= 15)
        message(f, n);
    fflush(stdout);
}

static void take_line(char *s)
{
    s[strcspn(s, "\r")] = 0;
    if (!strstr(s, ": "))
        fprintf(stderr, "modem: NAME: TEXT expected\n");
    else if (n_in < 255)
        incoming[n_in++] = strdup(s);
}

int main(int argc, char **argv)
{
    static struct line l;
    char link[4096], text[4096], *nl;
    size_t len = 0;
    const char *dir = getenv("M10_PORTS");
    if (argc != 3 || (sats = atoi(argv[2])) < 0 || sats > 255) {
        fprintf(stderr, "usage: modem N SATS (0 to 255)\n");
        return 2;
    }
    l.fd = posix_openpt(O_RDWR | O_NOCTTY);
    if (l.fd < 0 || grantpt(l.fd) || unlockpt(l.fd)) {
        perror("modem");
        return 1;
    }
    /* Held open so that the line keeps its raw mode between the program's opens. */
    int slave = open(ptsname(l.fd), O_RDWR | O_NOCTTY);
    struct termios t;
    tcgetattr(slave, &t);
    cfmakeraw(&t);
    tcsetattr(slave, TCSANOW, &t);
    snprintf(link, sizeof link, "%s/COM%s", dir ? dir : "/tmp", argv[1]);
    unlink(link);
    if (symlink(ptsname(l.fd), link)) {
        perror(link);
        return 1;
    }
    struct pollfd p[2] = { { 0, POLLIN, 0 }, { l.fd, POLLIN, 0 } };
    for (;;) {
        poll(p, 2, -1);
        if (p[0].revents) {
            ssize_t r = read(0, text + len, sizeof text - 1 - len);
            if (r <= 0)
                break;
            len += r;
            text[len] = 0;
            while ((nl = strchr(text, '\n')) || len == sizeof text - 1) {
                size_t used = nl ? (size_t)(nl - text) + 1 : len;
                if (nl)
                    *nl = 0;
                take_line(text);
                memmove(text, text + used, len - used + 1);
                len -= used;
            }
        }
        if (p[1].revents & POLLIN && line_fill(&l) > 0) {
            long n;
            while ((n = frame_next(&l)) != 0) {
                answer(l.fd, l.buf, n);
                line_drop(&l, n < 0 ? -n : n);
            }
        }
    }
    unlink(link);
    return 0;
}
