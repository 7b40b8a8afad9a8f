/* Stand-in for the modem's native library, m10apilib.dll, which cannot be had here: written from
   the Declares in src/M10_API/m10DLL.vb and M10Satellite, with only the calls M10Satellite makes.
   It opens the serial device $M10_PORTS/COM<n> (M10_PORTS defaults to /tmp) and writes and reads
   the frames of frame.h on it. Every call but DLLSC_Init does nothing and returns non-zero when
   DLLSC_Init could not open the port. */
#include <fcntl.h>
#include <stdio.h>
#include <stdlib.h>
#include <termios.h>
#include "frame.h"

/* EMAIL_ADDRESS as the marshaller lays it out. */
struct email_address {
    char address[50];
    int type;
    unsigned char isSpeedDial;
};

struct line *DLLSC_Init(short com_port_num)
{
    const char *dir = getenv("M10_PORTS");
    char path[4096];
    snprintf(path, sizeof path, "%s/COM%d", dir ? dir : "/tmp", com_port_num);
    int fd = open(path, O_RDWR | O_NOCTTY | O_NONBLOCK);
    if (fd < 0)
        return NULL;
    struct termios t;
    if (tcgetattr(fd, &t) == 0) {
        cfmakeraw(&t);
        tcsetattr(fd, TCSANOW, &t);
    }
    struct line *l = calloc(1, sizeof *l);
    l->fd = fd;
    return l;
}

void DLLSC_Reset(struct line *l)
{
    if (l)
        frame_write(l->fd, CONFIGURATION_COMMAND, NULL, 0);
}

void DLLSC_Flush(struct line *l)
{
    if (l) {
        tcflush(l->fd, TCIFLUSH);
        l->len = 0;
    }
}

int DLLSC_sndLinkLevelAck(struct line *l, int status)
{
    unsigned char f[] = { status };
    return l ? frame_write(l->fd, LINK_LEVEL_ACK, f, sizeof f) : -1;
}

int DLLSC_sndCommunicationsCommand(struct line *l, unsigned char pkt_seq_num, int type_code, unsigned value,
                                   unsigned char gwy_id)
{
    unsigned char f[] = { pkt_seq_num, type_code, value, value >> 8, value >> 16, value >> 24, gwy_id };
    return l ? frame_write(l->fd, COMMUNICATIONS_COMMAND, f, sizeof f) : -1;
}

int DLLSC_sndMessage(struct line *l, unsigned char pkt_seq_num, unsigned char gwy_id, int wait_for_poll,
                     int ack_level, int priority, int msg_body_type, int msg_data_type, unsigned char mha_ref_num,
                     const struct email_address *address_list, unsigned char address_count,
                     const char *subject, int subject_length, const char *msg_body, int body_length)
{
    static unsigned char f[FRAME_MAX];
    size_t n = 0;
    if (!l)
        return -1;
    f[n++] = pkt_seq_num;
    f[n++] = gwy_id;
    f[n++] = wait_for_poll != 0;
    f[n++] = ack_level;
    f[n++] = priority;
    f[n++] = msg_body_type;
    f[n++] = msg_data_type;
    f[n++] = mha_ref_num;
    f[n++] = address_count;
    for (int i = 0; i < address_count; i++) {
        size_t a = strnlen(address_list[i].address, sizeof address_list[i].address);
        f[n++] = address_list[i].type;
        f[n++] = address_list[i].isSpeedDial;
        memcpy(f + n, address_list[i].address, a);
        n += a;
        f[n++] = 0;
    }
    if (n + subject_length + 1 + body_length > FRAME_MAX - 6)
        return -1;
    memcpy(f + n, subject, subject_length);
    n += subject_length;
    f[n++] = 0;
    memcpy(f + n, msg_body, body_length);
    return frame_write(l->fd, SCO_MESSAGE, f, n + body_length);
}

/* Never waits. A frame with bad check bytes is dropped, and so is one longer than *bytes. */
int DLLSC_GetNextPacket(struct line *l, unsigned char *buff, int *bytes, int *type)
{
    long n;
    if (!l)
        return -1;
    line_fill(l);
    while ((n = frame_next(l)) < 0)
        line_drop(l, -n);
    if (n == 0)
        return 1;
    int rc = n > *bytes ? 2 : 0;
    if (rc == 0) {
        memcpy(buff, l->buf, n);
        *bytes = n;
        *type = l->buf[1];
    }
    line_drop(l, n);
    return rc;
}
