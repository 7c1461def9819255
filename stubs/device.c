/*
 * Stand-in for the handheld's native libraries: BCDCore (the barcode scanner) and CoreDll.Dll (the
 * Windows CE kernel), as one library so that the scanner and MessageWindow share one message queue.
 * Built as libBCDCore.so with a link libCoreDll.Dll.so beside IdentificationTag.exe.
 *
 * The scanner reads standard input: each line is one scan. Its text is kept as UTF-16 for
 * BcdGetString/BcdGetLength and WM_SCANNED is posted to the window given to BcdSetHWND.
 * CreateMutexW holds a named lock (flock on a file in /tmp) until the process ends.
 */
#include <errno.h>
#include <fcntl.h>
#include <iconv.h>
#include <poll.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <sys/file.h>
#include <unistd.h>

#define ERROR_ALREADY_EXISTS 183
#define WM_SCANNED (0x400 + 30583)
#define QUEUE_SIZE 256
#define SCAN_MAX 4096

typedef struct { void *hwnd; uint32_t message; intptr_t wParam; intptr_t lParam; } MSG;

static __thread int last_error;

int GetLastError(void) { return last_error; }

/* Mono hands the name over as a UTF-8 string: the DllImport names no CharSet. */
intptr_t CreateMutexW(void *attributes, int initialOwner, const char *name)
{
    char path[512];
    int fd;
    (void)attributes; (void)initialOwner;
    snprintf(path, sizeof path, "/tmp/CoreDll-mutex-%s.lock", name ? name : "");
    fd = open(path, O_RDWR | O_CREAT, 0666);
    if (fd < 0) { last_error = errno; return 0; }
    last_error = flock(fd, LOCK_EX | LOCK_NB) == 0 ? 0 : ERROR_ALREADY_EXISTS;
    return fd + 1;
}

/* The message queue: one per process. */
static MSG queue[QUEUE_SIZE];
static int queue_head, queue_count;
static pthread_mutex_t queue_lock = PTHREAD_MUTEX_INITIALIZER;

int PostMessageW(void *hwnd, uint32_t message, intptr_t wParam, intptr_t lParam)
{
    int posted = 0;
    pthread_mutex_lock(&queue_lock);
    if (queue_count < QUEUE_SIZE) {
        MSG *m = &queue[(queue_head + queue_count++) % QUEUE_SIZE];
        m->hwnd = hwnd; m->message = message; m->wParam = wParam; m->lParam = lParam;
        posted = 1;
    }
    pthread_mutex_unlock(&queue_lock);
    return posted;
}

/* MessageWindow asks for every message (no range filter) of its own window. */
int PeekMessageW(MSG *msg, void *hwnd, uint32_t filterMin, uint32_t filterMax, uint32_t remove)
{
    int i, found = 0;
    (void)filterMin; (void)filterMax;
    pthread_mutex_lock(&queue_lock);
    for (i = 0; i < queue_count && !found; i++) {
        MSG *m = &queue[(queue_head + i) % QUEUE_SIZE];
        if (hwnd && m->hwnd != hwnd)
            continue;
        *msg = *m;
        found = 1;
        if (remove & 1) {
            for (; i > 0; i--)
                queue[(queue_head + i) % QUEUE_SIZE] = queue[(queue_head + i - 1) % QUEUE_SIZE];
            queue_head = (queue_head + 1) % QUEUE_SIZE;
            queue_count--;
        }
    }
    pthread_mutex_unlock(&queue_lock);
    return found;
}

/* The scanner. */
static pthread_t reader;
static volatile int reading, enabled = 1;
static void *scan_hwnd;
static uint16_t scan_text[SCAN_MAX];
static int scan_length;

static void scanned(const char *line, size_t length)
{
    iconv_t cd = iconv_open("UTF-16LE", "UTF-8");
    char *in = (char *)line, *out = (char *)scan_text;
    size_t out_left = sizeof scan_text;
    iconv(cd, &in, &length, &out, &out_left);
    iconv_close(cd);
    scan_length = (int)((sizeof scan_text - out_left) / 2);
    PostMessageW(scan_hwnd, WM_SCANNED, 0, 0);
}

static void *read_scans(void *unused)
{
    char line[SCAN_MAX];
    size_t length = 0;
    struct pollfd in = { 0, POLLIN, 0 };
    (void)unused;
    while (reading) {
        char c;
        if (poll(&in, 1, 100) <= 0) continue;
        if (read(0, &c, 1) != 1) break;
        if (c == '\n') {
            if (length && line[length - 1] == '\r') length--;
            if (enabled) scanned(line, length);
            length = 0;
        } else if (length < sizeof line) {
            line[length++] = c;
        }
    }
    return unused;
}

intptr_t BcdOpen(void)
{
    if (!reading) {
        reading = 1;
        pthread_create(&reader, NULL, read_scans, NULL);
    }
    return 1;
}

void BcdClose(void)
{
    if (reading) {
        reading = 0;
        pthread_join(reader, NULL);
    }
}

void BcdIsEnabled(int enable) { enabled = enable; }
void BcdSetResultType(int type) { (void)type; }
void BcdSetHWND(void *hwnd) { scan_hwnd = hwnd; }
uint16_t *BcdGetString(void) { return scan_text; }
int BcdGetLength(void) { return scan_length; }
void BcdTrigTurnOn(int trigger) { (void)trigger; }
