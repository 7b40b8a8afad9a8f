/* Stand-in code, shared by the stand-ins of the modem's native library (m10apilib.c) and of the
   modem (modem.c): the frames they exchange on the serial line. A frame is the start byte, the
   packet type, the whole frame's length (low byte first), the fields from byte 4, and two check
   bytes, Fletcher-16 over every byte before them. */
#include <errno.h>
#include <poll.h>
#include <string.h>
#include <unistd.h>

#define START 0xA5
#define FRAME_MAX 65535

enum { LINK_LEVEL_ACK = 1, CONFIGURATION_COMMAND = 2, COMMUNICATIONS_COMMAND = 3, STATUS = 5,
       SCO_MESSAGE = 6, SCT_MESSAGE = 12 };

/* One end of the serial line, with what has arrived on it and is not taken yet. */
struct line {
    int fd;
    size_t len;
    unsigned char buf[2 * FRAME_MAX];
};

/* s1 in the low byte, s2 in the high. */
static unsigned fletcher(const unsigned char *p, size_t n)
{
    unsigned s1 = 0, s2 = 0;
    while (n--) {
        s1 = (s1 + *p++) % 255;
        s2 = (s2 + s1) % 255;
    }
    return s1 | s2 << 8;
}

/* Writes a frame of the given type around n bytes of fields; returns 0 once it is written. */
static int frame_write(int fd, int type, const unsigned char *fields, size_t n)
{
    static unsigned char f[FRAME_MAX];
    size_t len = n + 6, done = 0;
    if (len > FRAME_MAX)
        return -1;
    f[0] = START;
    f[1] = type;
    f[2] = len & 0xff;
    f[3] = len >> 8;
    if (n)
        memcpy(f + 4, fields, n);
    unsigned sum = fletcher(f, len - 2);
    f[len - 2] = sum & 0xff;
    f[len - 1] = sum >> 8;
    while (done < len) {
        ssize_t w = write(fd, f + done, len - done);
        if (w > 0)
            done += w;
        else if (w < 0 && errno == EAGAIN) {
            struct pollfd p = { fd, POLLOUT, 0 };
            poll(&p, 1, -1);
        } else if (w < 0 && errno != EINTR)
            return -1;
    }
    return 0;
}

/* Reads what has arrived, without waiting; returns what read returned. */
static ssize_t line_fill(struct line *l)
{
    ssize_t r = read(l->fd, l->buf + l->len, sizeof l->buf - l->len);
    if (r > 0)
        l->len += r;
    return r;
}

static void line_drop(struct line *l, size_t n)
{
    memmove(l->buf, l->buf + n, l->len - n);
    l->len -= n;
}

/* The length of the whole frame at the front of the buffer, negative when its check bytes are
   bad; 0 while none has arrived whole. Bytes that start no frame are dropped. */
static long frame_next(struct line *l)
{
    for (;;) {
        size_t skip = 0;
        while (skip < l->len && l->buf[skip] != START)
            skip++;
        line_drop(l, skip);
        if (l->len < 4)
            return 0;
        size_t len = l->buf[2] | l->buf[3] << 8;
        if (len < 6) {
            line_drop(l, 1);
            continue;
        }
        if (l->len < len)
            return 0;
        unsigned sum = fletcher(l->buf, len - 2);
        return l->buf[len - 2] == (sum & 0xff) && l->buf[len - 1] == sum >> 8 ? (long)len : -(long)len;
    }
}
