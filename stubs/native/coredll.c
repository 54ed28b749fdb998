/* Stand-in for the four Windows CE coredll.dll calls that 002_PalmLiveUpdate and 003_JalraRia
 * declare, built as libcoredll.so and libCoredll.so (the code spells the name both ways).
 *   GetDiskFreeSpaceEx   the real free space (statvfs) of the folder asked; a CE path's
 *                        backslashes become slashes, so "\" is the host's root, as under MONO_IOMAP
 *   SystemParametersInfo SPI_GETOEMINFO (258) gives what uname reports ("Linux x86_64");
 *                        other actions return FALSE
 *   Sleep                really sleeps
 *   SetLocalTime         never changes the clock: it appends the requested local time,
 *                        "YYYY-MM-DD HH:MM:SS.mmm", to clock.txt in DEVICE_DIR (default ./device) */
#include "standin.h"
#include <errno.h>
#include <sys/statvfs.h>
#include <sys/utsname.h>

int32_t GetDiskFreeSpaceEx(const char *dir, int64_t *freeAvailable, int64_t *total, int64_t *totalFree)
{
    char path[1024];
    struct statvfs s;
    if (statvfs(*ce_path(dir, path) ? path : ".", &s) != 0) return 0; /* errno is the last error */
    if (freeAvailable) *freeAvailable = (int64_t)s.f_bavail * s.f_frsize;
    if (total) *total = (int64_t)s.f_blocks * s.f_frsize;
    if (totalFree) *totalFree = (int64_t)s.f_bfree * s.f_frsize;
    return 1;
}

BOOL SystemParametersInfo(uint32_t action, uint32_t param, char *pv, uint32_t winIni)
{
    struct utsname u;
    char text[200];
    if (!pv || uname(&u) != 0 || action != 258) return 0;
    snprintf(text, sizeof text, "%s %s", u.sysname, u.machine);
    put(pv, param, text);
    return 1;
}

void Sleep(int64_t ms)
{
    struct timespec t = {ms / 1000, ms % 1000 * 1000000};
    while (ms > 0 && nanosleep(&t, &t) != 0 && errno == EINTR) {}
}

BOOL SetLocalTime(const SYSTEMTIME *t)
{
    return t && append("clock.txt", "%04d-%02d-%02d %02d:%02d:%02d.%03d\n", t->wYear, t->wMonth, t->wDay,
                       t->wHour, t->wMinute, t->wSecond, t->wMilliseconds);
}
