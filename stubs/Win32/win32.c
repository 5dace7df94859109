/* Stand-in for the kernel32, user32 and shell32 functions the parts' jobs call.
 * kernel32: real behaviour over POSIX. user32/shell32 window and dialog calls: a plain stand-in
 * that returns failure (0), so the code's own fallback path runs. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdint.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

#define API __attribute__((visibility("default")))
#define EPOCH_DIFF 11644473600LL   /* seconds from 1601-01-01 to 1970-01-01 */

typedef struct { uint32_t lo, hi; } FILETIME;
typedef struct { uint16_t wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds; } SYSTEMTIME;
typedef struct {
    int32_t Bias; uint16_t StandardName[32]; SYSTEMTIME StandardDate; int32_t StandardBias;
    uint16_t DaylightName[32]; SYSTEMTIME DaylightDate; int32_t DaylightBias;
} TZI;

API void Sleep(int ms) { if (ms > 0) usleep((useconds_t)ms * 1000); }
API void RtlMoveMemory(void *dst, const void *src, int n) { if (n > 0) memmove(dst, src, (size_t)n); }
API void RtlZeroMemory(void *dst, int n) { if (n > 0) memset(dst, 0, (size_t)n); }
API void OutputDebugStringA(const char *s) { fprintf(stderr, "%s\n", s ? s : ""); }

static void wname(uint16_t *dst, const char *src)
{
    int i;
    memset(dst, 0, 64);
    for (i = 0; src && src[i] && i < 31; i++) dst[i] = (unsigned char)src[i];
}

/* Bias = minutes to add to local time to get UTC */
API int GetTimeZoneInformation(TZI *z)
{
    time_t now = time(NULL), jan, jul;
    struct tm tm, a, b;
    long std_off, dst_off;
    if (!z) return -1;
    localtime_r(&now, &tm);
    memset(&a, 0, sizeof a); a.tm_year = tm.tm_year; a.tm_mday = 1; a.tm_isdst = -1;
    b = a; b.tm_mon = 6;
    jan = mktime(&a); jul = mktime(&b);
    localtime_r(&jan, &a); localtime_r(&jul, &b);
    std_off = a.tm_gmtoff < b.tm_gmtoff ? a.tm_gmtoff : b.tm_gmtoff;
    dst_off = a.tm_gmtoff < b.tm_gmtoff ? b.tm_gmtoff : a.tm_gmtoff;
    memset(z, 0, sizeof *z);
    tzset();
    z->Bias = (int32_t)(-std_off / 60);
    wname(z->StandardName, tzname[0]);
    wname(z->DaylightName, tzname[1]);
    z->DaylightBias = (int32_t)(-(dst_off - std_off) / 60);
    if (dst_off == std_off) return 0;          /* TIME_ZONE_ID_UNKNOWN: no daylight saving */
    return tm.tm_isdst > 0 ? 2 : 1;            /* DAYLIGHT : STANDARD */
}

API int DosDateTimeToFileTime(uint16_t date, uint16_t tim, FILETIME *ft)
{
    struct tm tm;
    int64_t t;
    if (!ft) return 0;
    memset(&tm, 0, sizeof tm);
    tm.tm_year = ((date >> 9) & 127) + 80;
    tm.tm_mon = ((date >> 5) & 15) - 1;
    tm.tm_mday = date & 31;
    tm.tm_hour = (tim >> 11) & 31;
    tm.tm_min = (tim >> 5) & 63;
    tm.tm_sec = (tim & 31) * 2;
    if (tm.tm_mon < 0 || tm.tm_mon > 11 || tm.tm_mday < 1 || tm.tm_hour > 23 || tm.tm_min > 59 || tm.tm_sec > 59) return 0;
    t = ((int64_t)timegm(&tm) + EPOCH_DIFF) * 10000000LL;
    ft->lo = (uint32_t)t; ft->hi = (uint32_t)(t >> 32);
    return 1;
}

API int FileTimeToSystemTime(const FILETIME *ft, SYSTEMTIME *st)
{
    int64_t t;
    time_t s;
    struct tm tm;
    if (!ft || !st) return 0;
    t = (int64_t)(((uint64_t)ft->hi << 32) | ft->lo);
    if (t < 0) return 0;
    s = (time_t)(t / 10000000LL - EPOCH_DIFF);
    gmtime_r(&s, &tm);
    st->wYear = (uint16_t)(tm.tm_year + 1900); st->wMonth = (uint16_t)(tm.tm_mon + 1);
    st->wDayOfWeek = (uint16_t)tm.tm_wday; st->wDay = (uint16_t)tm.tm_mday;
    st->wHour = (uint16_t)tm.tm_hour; st->wMinute = (uint16_t)tm.tm_min; st->wSecond = (uint16_t)tm.tm_sec;
    st->wMilliseconds = (uint16_t)((t / 10000) % 1000);
    return 1;
}

API int CompareFileTime(const FILETIME *a, const FILETIME *b)
{
    uint64_t x = ((uint64_t)a->hi << 32) | a->lo, y = ((uint64_t)b->hi << 32) | b->lo;
    return x < y ? -1 : x > y ? 1 : 0;
}

/* window and shell dialog calls: no windows here */
API int GetWindowRect(int hwnd, void *rect) { (void)hwnd; (void)rect; return 0; }
API int GetWindowLongA(int hwnd, int index) { (void)hwnd; (void)index; return 0; }
API int SetWindowLongA(int hwnd, int index, intptr_t value) { (void)hwnd; (void)index; (void)value; return 0; }
API int CallWindowProcA(int proc, int hwnd, int msg, int wp, int lp) { (void)proc; (void)hwnd; (void)msg; (void)wp; (void)lp; return 0; }
API int SendMessageA(int hwnd, int msg, int wp, void *lp) { (void)hwnd; (void)msg; (void)wp; (void)lp; return 0; }
API int SHBrowseForFolderA(void *bi) { (void)bi; return 0; }
API int SHBrowseForFolder(void *bi) { (void)bi; return 0; }
API int SHGetPathFromIDListA(int pidl, char *path) { (void)pidl; (void)path; return 0; }
API int SHGetPathFromIDList(int pidl, char *path) { (void)pidl; (void)path; return 0; }
