/*
 * Stand-in for Windows CE's coredll.dll, the device's system library, which is not to be had
 * off the device. It holds only the functions ClickTrack calls:
 *   - the registry, kept in a file that lasts from one start to the next
 *     (COREDLL_REGISTRY, by default ~/.coredll-registry);
 *   - LoadCursor and SetCursor, which hand back handles and draw nothing;
 *   - LocalAlloc, LocalFree and LocalReAlloc on the process heap;
 *   - PlaySound and the waveOut functions: there is no sound device here, so a stand-in device
 *     "plays" each written buffer for as long as its length lasts at the opened format's bytes
 *     per second, then marks it done;
 *   - CreateProcess, which starts nothing.
 * Sounds and processes are recorded, one line a call, in the file COREDLL_LOG names, if any.
 */
#include <pthread.h>
#include <stdarg.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <malloc.h>
#include <time.h>
#include <unistd.h>

#define ERROR_SUCCESS 0
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_INVALID_HANDLE 6

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

static void log_line(const char *fmt, ...)
{
    const char *path = getenv("COREDLL_LOG");
    FILE *f;
    va_list ap;

    if (!path || !*path || !(f = fopen(path, "a")))
        return;
    va_start(ap, fmt);
    vfprintf(f, fmt, ap);
    va_end(ap);
    fputc('\n', f);
    fclose(f);
}

/* ---- Registry ------------------------------------------------------------------------------
 * The file holds one line a key ("K\tpath") and one a value ("V\tpath\tname\ttype\thex").
 * A key's path is its root handle in hex, a backslash and its subkey; names match without
 * regard to case, as on the device. */

#define MAX_LINES 1024
#define MAX_OPEN 64

static char *lines[MAX_LINES];
static int line_count;
static char open_keys[MAX_OPEN][512];

static const char *registry_path(void)
{
    static char path[1024];
    const char *env = getenv("COREDLL_REGISTRY");

    if (env && *env)
        return env;
    snprintf(path, sizeof path, "%s/.coredll-registry", getenv("HOME") ? getenv("HOME") : ".");
    return path;
}

static void registry_load(void)
{
    char buf[8192];
    FILE *f = fopen(registry_path(), "r");

    while (line_count > 0)
        free(lines[--line_count]);
    if (!f)
        return;
    while (line_count < MAX_LINES && fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\n")] = 0;
        if (*buf)
            lines[line_count++] = strdup(buf);
    }
    fclose(f);
}

static void registry_save(void)
{
    FILE *f = fopen(registry_path(), "w");
    int i;

    if (!f)
        return;
    for (i = 0; i < line_count; i++)
        fprintf(f, "%s\n", lines[i]);
    fclose(f);
}

/* The key path a handle names: a root handle, or one that RegOpenKeyEx/RegCreateKeyEx gave. */
static int key_path(int hkey, const char *subkey, char *out, size_t size)
{
    const char *base;
    char root[16];

    if (hkey > 0 && hkey <= MAX_OPEN && open_keys[hkey - 1][0]) {
        base = open_keys[hkey - 1];
    } else if ((unsigned)hkey >= 0x80000000u && (unsigned)hkey <= 0x80000003u) {
        snprintf(root, sizeof root, "%x", (unsigned)hkey);
        base = root;
    } else {
        return 0;
    }
    if (subkey && *subkey)
        snprintf(out, size, "%s\\%s", base, subkey);
    else
        snprintf(out, size, "%s", base);
    return 1;
}

static int find_line(char kind, const char *path, const char *name)
{
    int i;
    size_t plen = strlen(path);

    for (i = 0; i < line_count; i++) {
        const char *l = lines[i];
        if (l[0] != kind || strncasecmp(l + 2, path, plen) != 0 || l[2 + plen] != (kind == 'K' ? 0 : '\t'))
            continue;
        if (kind == 'K')
            return i;
        if (strncasecmp(l + 3 + plen, name, strlen(name)) == 0 && l[3 + plen + strlen(name)] == '\t')
            return i;
    }
    return -1;
}

static int open_handle(const char *path)
{
    int i;

    for (i = 0; i < MAX_OPEN; i++)
        if (!open_keys[i][0]) {
            snprintf(open_keys[i], sizeof open_keys[i], "%s", path);
            return i + 1;
        }
    return 0;
}

int RegOpenKeyEx(int hkey, const char *subkey, int options, int sam, int *result)
{
    char path[512];
    int rc = ERROR_FILE_NOT_FOUND;

    pthread_mutex_lock(&lock);
    registry_load();
    if (key_path(hkey, subkey, path, sizeof path) && find_line('K', path, NULL) >= 0) {
        *result = open_handle(path);
        rc = *result ? ERROR_SUCCESS : ERROR_INVALID_HANDLE;
    }
    pthread_mutex_unlock(&lock);
    return rc;
}

int RegCreateKeyEx(int hkey, const char *subkey, int reserved, void *cls, int options, int sam,
                   void *security, intptr_t *result, int *disposition)
{
    char path[512], line[600];
    int rc = ERROR_INVALID_HANDLE;

    pthread_mutex_lock(&lock);
    registry_load();
    if (key_path(hkey, subkey, path, sizeof path)) {
        int created = find_line('K', path, NULL) < 0;
        if (created && line_count < MAX_LINES) {
            snprintf(line, sizeof line, "K\t%s", path);
            lines[line_count++] = strdup(line);
            registry_save();
        }
        *result = open_handle(path);
        if (disposition)
            *disposition = created ? 1 : 2; /* REG_CREATED_NEW_KEY, REG_OPENED_EXISTING_KEY */
        rc = *result ? ERROR_SUCCESS : ERROR_INVALID_HANDLE;
    }
    pthread_mutex_unlock(&lock);
    return rc;
}

int RegCloseKey(int hkey)
{
    if (hkey <= 0 || hkey > MAX_OPEN || !open_keys[hkey - 1][0])
        return ERROR_INVALID_HANDLE;
    pthread_mutex_lock(&lock);
    open_keys[hkey - 1][0] = 0;
    pthread_mutex_unlock(&lock);
    return ERROR_SUCCESS;
}

/* With no buffer only the value's size is given; with one, its bytes as far as they fit. */
int RegQueryValueEx(int hkey, const char *name, int reserved, int *type, unsigned char *data, int *size)
{
    char path[512];
    int rc = ERROR_FILE_NOT_FOUND, i;

    pthread_mutex_lock(&lock);
    registry_load();
    if (key_path(hkey, NULL, path, sizeof path) && (i = find_line('V', path, name ? name : "")) >= 0) {
        const char *fields = lines[i] + 3 + strlen(path) + strlen(name ? name : "") + 1;
        char *hex;
        int value_type = (int)strtol(fields, &hex, 10), len = 0;

        if (*hex == '\t')
            hex++;
        len = (int)strlen(hex) / 2;
        if (type)
            *type = value_type;
        if (data) {
            int j, n = len < *size ? len : *size;
            for (j = 0; j < n; j++)
                sscanf(hex + 2 * j, "%2hhx", &data[j]);
        }
        *size = len;
        rc = ERROR_SUCCESS;
    }
    pthread_mutex_unlock(&lock);
    return rc;
}

int RegSetValueEx(int hkey, const char *name, int reserved, int type, const unsigned char *data, int size)
{
    char path[512];
    int rc = ERROR_INVALID_HANDLE, i, j;

    pthread_mutex_lock(&lock);
    registry_load();
    if (key_path(hkey, NULL, path, sizeof path) && find_line('K', path, NULL) >= 0) {
        size_t len = strlen(path) + strlen(name ? name : "") + 2 * (size_t)size + 32;
        char *line = malloc(len);
        int n = snprintf(line, len, "V\t%s\t%s\t%d\t", path, name ? name : "", type);

        for (j = 0; j < size; j++)
            n += snprintf(line + n, len - n, "%02x", data[j]);
        if ((i = find_line('V', path, name ? name : "")) >= 0) {
            free(lines[i]);
            lines[i] = line;
        } else if (line_count < MAX_LINES) {
            lines[line_count++] = line;
        } else {
            free(line);
        }
        registry_save();
        rc = ERROR_SUCCESS;
    }
    pthread_mutex_unlock(&lock);
    return rc;
}

/* ---- Cursors --------------------------------------------------------------------------- */

static int current_cursor;

int LoadCursor(int instance, int cursor_id)
{
    return cursor_id;
}

int SetCursor(int cursor)
{
    int previous = current_cursor;
    current_cursor = cursor;
    return previous;
}

/* ---- Local heap ------------------------------------------------------------------------ */

#define LMEM_ZEROINIT 64

void *LocalAlloc(int flags, int bytes)
{
    return (flags & LMEM_ZEROINIT) ? calloc(1, bytes > 0 ? bytes : 1) : malloc(bytes > 0 ? bytes : 1);
}

void *LocalFree(void *mem)
{
    free(mem);
    return NULL;
}

void *LocalReAlloc(void *mem, int bytes, int flags)
{
    size_t old = mem ? malloc_usable_size(mem) : 0;
    unsigned char *p = realloc(mem, bytes > 0 ? bytes : 1);

    if (p && (flags & LMEM_ZEROINIT) && (size_t)bytes > old)
        memset(p + old, 0, bytes - old);
    return p;
}

/* ---- Sound ----------------------------------------------------------------------------- */

#define SND_MEMORY 4

int PlaySound(const unsigned char *sound, void *module, int flags)
{
    int size = 0;

    if (sound && (flags & SND_MEMORY) && memcmp(sound, "RIFF", 4) == 0)
        size = (sound[4] | sound[5] << 8 | sound[6] << 16 | sound[7] << 24) + 8;
    log_line("PlaySound %d %d", flags, size);
    return 1;
}

typedef struct wavehdr {
    unsigned char *lpData;
    uint32_t dwBufferLength;
    uint32_t dwBytesRecorded;
    uintptr_t dwUser;
    uint32_t dwFlags;
    uint32_t dwLoops;
    struct wavehdr *lpNext;
    uintptr_t reserved;
} WAVEHDR;

#define WHDR_DONE 1
#define WHDR_PREPARED 2
#define WHDR_INQUEUE 16
#define WAVERR_BADFORMAT 32
#define WAVERR_STILLPLAYING 33
#define WAVERR_UNPREPARED 34

typedef struct {
    pthread_t thread;
    int running, paused;
    uint32_t bytes_per_sec;
    WAVEHDR *queue[16];
    int queued;
    double played_ms; /* of the first queued buffer */
} Device;

static double now_ms(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec * 1000.0 + ts.tv_nsec / 1e6;
}

static void done_first(Device *dev)
{
    WAVEHDR *hdr = dev->queue[0];

    hdr->dwFlags = (hdr->dwFlags & ~WHDR_INQUEUE) | WHDR_DONE;
    memmove(dev->queue, dev->queue + 1, --dev->queued * sizeof dev->queue[0]);
    dev->played_ms = 0;
}

/* The device's clock: it runs while something is queued and the device is not paused. */
static void *device_thread(void *arg)
{
    Device *dev = arg;
    double last = now_ms();

    pthread_mutex_lock(&lock);
    while (dev->running) {
        double t = now_ms();
        if (dev->queued && !dev->paused) {
            dev->played_ms += t - last;
            if (dev->played_ms >= dev->queue[0]->dwBufferLength * 1000.0 / dev->bytes_per_sec)
                done_first(dev);
        }
        last = t;
        pthread_mutex_unlock(&lock);
        usleep(2000);
        pthread_mutex_lock(&lock);
    }
    pthread_mutex_unlock(&lock);
    return NULL;
}

int waveOutOpen(Device **handle, int device_id, const unsigned char *format, void *callback,
                void *instance, int open_flags)
{
    uint32_t bps;
    Device *dev;

    if (!format)
        return WAVERR_BADFORMAT;
    memcpy(&bps, format + 8, 4); /* WAVEFORMATEX.nAvgBytesPerSec */
    if (bps == 0)
        return WAVERR_BADFORMAT;
    dev = calloc(1, sizeof *dev);
    dev->bytes_per_sec = bps;
    dev->running = 1;
    pthread_create(&dev->thread, NULL, device_thread, dev);
    *handle = dev;
    log_line("waveOutOpen %u", bps);
    return 0;
}

int waveOutPrepareHeader(Device *dev, WAVEHDR *hdr, int size)
{
    hdr->dwFlags |= WHDR_PREPARED;
    return 0;
}

int waveOutUnprepareHeader(Device *dev, WAVEHDR *hdr, int size)
{
    if (hdr->dwFlags & WHDR_INQUEUE)
        return WAVERR_STILLPLAYING;
    hdr->dwFlags &= ~WHDR_PREPARED;
    return 0;
}

int waveOutWrite(Device *dev, WAVEHDR *hdr, int size)
{
    int rc = 0;

    pthread_mutex_lock(&lock);
    if (!(hdr->dwFlags & WHDR_PREPARED)) {
        rc = WAVERR_UNPREPARED;
    } else if (dev->queued < 16) {
        hdr->dwFlags = (hdr->dwFlags & ~WHDR_DONE) | WHDR_INQUEUE;
        dev->queue[dev->queued++] = hdr;
        log_line("waveOutWrite %u", hdr->dwBufferLength);
    }
    pthread_mutex_unlock(&lock);
    return rc;
}

int waveOutPause(Device *dev)
{
    dev->paused = 1;
    return 0;
}

int waveOutRestart(Device *dev)
{
    dev->paused = 0;
    return 0;
}

/* Everything queued is marked done at once. */
int waveOutReset(Device *dev)
{
    pthread_mutex_lock(&lock);
    while (dev->queued)
        done_first(dev);
    pthread_mutex_unlock(&lock);
    return 0;
}

int waveOutClose(Device *dev)
{
    pthread_mutex_lock(&lock);
    if (dev->queued) {
        pthread_mutex_unlock(&lock);
        return WAVERR_STILLPLAYING;
    }
    dev->running = 0;
    pthread_mutex_unlock(&lock);
    pthread_join(dev->thread, NULL);
    free(dev);
    return 0;
}

/* ---- Processes ------------------------------------------------------------------------- */

typedef struct {
    intptr_t process, thread;
    int process_id, thread_id;
} ProcessInformation;

int CreateProcess(const char *image, const char *command_line, void *process_attributes,
                  void *thread_attributes, int inherit, int flags, void *environment,
                  void *directory, void *startup_info, ProcessInformation *info)
{
    log_line("CreateProcess %s %s", image ? image : "", command_line ? command_line : "");
    if (info) {
        info->process = 1;
        info->thread = 2;
        info->process_id = getpid();
        info->thread_id = 1;
    }
    return 1;
}
