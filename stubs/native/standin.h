/* Helpers shared by the native device stand-ins (bbappapi.c, bbcfdll.c, coredll.c).
 * Device files live in the folder named by DEVICE_DIR (default: ./device under the working
 * directory), which is created on first use. CE paths (backslashes) become host paths. */
#define _GNU_SOURCE
#include <stdarg.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <time.h>
#include <pthread.h>

typedef int32_t BOOL;
typedef struct { int16_t wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds; } SYSTEMTIME;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static uint32_t last_handle;

/* Full path of a device file in DEVICE_DIR. */
static const char *dev_file(const char *name, char *out)
{
    const char *dir = getenv("DEVICE_DIR");
    if (!dir || !*dir) dir = "device";
    mkdir(dir, 0777);
    snprintf(out, 1024, "%s/%s", dir, name);
    return out;
}

/* A Windows CE path as the host sees it: backslashes become slashes (as MONO_IOMAP does). */
static const char *ce_path(const char *in, char *out)
{
    snprintf(out, 1024, "%s", in ? in : "");
    for (char *p = out; *p; p++) if (*p == '\\') *p = '/';
    return out;
}

static void to_systemtime(const struct tm *tm, SYSTEMTIME *st)
{
    st->wYear = tm->tm_year + 1900; st->wMonth = tm->tm_mon + 1; st->wDayOfWeek = tm->tm_wday;
    st->wDay = tm->tm_mday; st->wHour = tm->tm_hour; st->wMinute = tm->tm_min;
    st->wSecond = tm->tm_sec; st->wMilliseconds = 0;
}

/* Local time now, as text ("YYYY-MM-DD HH:MM:SS") and as a SYSTEMTIME. */
static void now(char *text, SYSTEMTIME *st)
{
    time_t t = time(NULL);
    struct tm tm;
    localtime_r(&t, &tm);
    if (text) strftime(text, 20, "%Y-%m-%d %H:%M:%S", &tm);
    if (st) to_systemtime(&tm, st);
}

/* Appends formatted text to a device file. */
static int append(const char *name, const char *fmt, ...)
{
    char path[1024];
    va_list ap;
    pthread_mutex_lock(&lock);
    FILE *f = fopen(dev_file(name, path), "ab");
    if (f) { va_start(ap, fmt); vfprintf(f, fmt, ap); va_end(ap); fclose(f); }
    pthread_mutex_unlock(&lock);
    return f != NULL;
}

/* Copies a string into a caller's buffer of size n (NUL included). */
static void put(char *dst, uint32_t n, const char *src)
{
    if (dst && n) snprintf(dst, n, "%s", src);
}

/* Handles of one device: several may be open at once; 0 is never a handle. */
typedef struct { uint32_t h[16]; } handles;

static uint32_t open_handle(handles *d)
{
    uint32_t r = 0;
    pthread_mutex_lock(&lock);
    for (int i = 0; i < 16 && !r; i++) if (!d->h[i]) r = d->h[i] = ++last_handle;
    pthread_mutex_unlock(&lock);
    return r;
}

static int is_open(handles *d, uint32_t h)
{
    for (int i = 0; h && i < 16; i++) if (d->h[i] == h) return 1;
    return 0;
}

static int close_handle(handles *d, uint32_t h)
{
    pthread_mutex_lock(&lock);
    int i = 0;
    while (i < 16 && (!h || d->h[i] != h)) i++;
    if (i < 16) d->h[i] = 0;
    pthread_mutex_unlock(&lock);
    return i < 16;
}
