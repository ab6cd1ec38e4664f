/* Stand-in for the panel PC's coredll (Windows CE): the KEY1: key device that DALIDocViewer
   polls. Key presses come from the file or FIFO that DALI_PANEL_KEYS names, one key status a
   line: 1, 2, 4 ... 64 for keys 1 to 7, 0 when released. Without it there is no key device. */
#include <fcntl.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

#define MAX_DEVICES 256
#define EVENT_BASE 0x10000
#define WAIT_OBJECT_0 0
#define WAIT_TIMEOUT 0x102

struct key_device {
    char line[64];
    int length;
    int status;
};

static struct key_device devices[MAX_DEVICES];
static __thread int opened = -1;

intptr_t CreateFile(const char *name, unsigned access, unsigned share, void *security,
                    unsigned disposition, unsigned flags, void *template_file)
{
    const char *path = getenv("DALI_PANEL_KEYS");
    int fd;

    if (path == NULL || strcmp(name, "KEY1:") != 0)
        return -1;
    fd = open(path, O_RDWR | O_NONBLOCK);
    if (fd >= MAX_DEVICES) {
        close(fd);
        fd = -1;
    }
    if (fd >= 0)
        memset(&devices[fd], 0, sizeof devices[fd]);
    opened = fd;
    return fd;
}

/* The key driver signals the event when a key changes: here, the device this thread opened. */
intptr_t CreateEvent(void *attributes, int manual_reset, int initial_state, const char *name)
{
    return opened < 0 ? 0 : EVENT_BASE + opened;
}

/* Takes the next whole line that was written to the device, if any. */
static int next_key(int fd)
{
    struct key_device *d = &devices[fd];
    char *end;
    ssize_t n;

    for (;;) {
        end = memchr(d->line, '\n', d->length);
        if (end != NULL) {
            *end = 0;
            d->status = atoi(d->line);
            d->length -= (int)(end + 1 - d->line);
            memmove(d->line, end + 1, d->length);
            return 1;
        }
        if (d->length == sizeof d->line)
            d->length = 0;
        n = read(fd, d->line + d->length, sizeof d->line - d->length);
        if (n <= 0)
            return 0;
        d->length += (int)n;
    }
}

int WaitForSingleObject(intptr_t event, int milliseconds)
{
    int fd = (int)(event - EVENT_BASE);
    struct timespec tick = { 0, 10 * 1000000 };
    int waited;

    if (fd < 0 || fd >= MAX_DEVICES)
        return WAIT_TIMEOUT;
    for (waited = 0; milliseconds < 0 || waited < milliseconds; waited += 10) {
        if (next_key(fd))
            return WAIT_OBJECT_0;
        nanosleep(&tick, NULL);
    }
    return next_key(fd) ? WAIT_OBJECT_0 : WAIT_TIMEOUT;
}

/* Reads the key status into the first byte of the four-byte buffer. */
int DeviceIoControl(int device, int code, void *in, int in_size, unsigned char *out, int out_size,
                    int *returned, void *overlapped)
{
    if (device < 0 || device >= MAX_DEVICES || out_size < 4)
        return 0;
    memset(out, 0, 4);
    out[0] = (unsigned char)devices[device].status;
    *returned = 4;
    return 1;
}
