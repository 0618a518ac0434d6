/* Stand-in for the Windows API calls that ATarget makes into kernel32.dll, shlwapi.dll and
 * winmm.dll, built as libwinapi.so and mapped in by the dllmap of ATarget.exe.config under Mono.
 * INI files and relative paths are handled for real; the sound device plays nothing; the system
 * clock is the host's UTC clock plus an offset kept in this process, which SetSystemTime moves. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/time.h>
#include <time.h>

#define MAX_LINES 4096
#define LINE_LEN 1024

static void unix_path(char *dst, const char *src, size_t size)
{
    size_t i;
    for (i = 0; src[i] && i + 1 < size; i++)
        dst[i] = src[i] == '\\' ? '/' : src[i];
    dst[i] = 0;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Reads the file into lines (without their line ends); returns the count, 0 for a missing file. */
static int read_lines(const char *file, char lines[][LINE_LEN])
{
    char path[LINE_LEN];
    int n = 0;
    FILE *f;
    unix_path(path, file, sizeof path);
    f = fopen(path, "r");
    if (!f) return 0;
    while (n < MAX_LINES && fgets(lines[n], LINE_LEN, f)) {
        lines[n][strcspn(lines[n], "\r\n")] = 0;
        n++;
    }
    fclose(f);
    return n;
}

/* Is the line "[section]"? */
static int is_section(const char *line, const char *section)
{
    char buf[LINE_LEN], *s;
    strcpy(buf, line);
    s = trim(buf);
    if (*s != '[') return 0;
    if (!section) return 1;
    s++;
    s[strcspn(s, "]")] = 0;
    return strcasecmp(trim(s), section) == 0;
}

/* Is the line "key=..."? Then returns the value's start. */
static const char *key_value(const char *line, const char *key)
{
    char buf[LINE_LEN];
    const char *eq = strchr(line, '=');
    if (!eq || eq - line >= LINE_LEN) return NULL;
    memcpy(buf, line, eq - line);
    buf[eq - line] = 0;
    return strcasecmp(trim(buf), key) == 0 ? eq + 1 : NULL;
}

int GetPrivateProfileString(const char *app, const char *key, const char *def, char *ret, int size, const char *file)
{
    static char lines[MAX_LINES][LINE_LEN];
    char value[LINE_LEN];
    const char *v;
    int n = read_lines(file, lines), i, in = 0;
    strncpy(value, def ? def : "", LINE_LEN - 1);
    value[LINE_LEN - 1] = 0;
    for (i = 0; i < n; i++) {
        if (is_section(lines[i], NULL)) {
            in = is_section(lines[i], app);
        } else if (in && (v = key_value(lines[i], key))) {
            strcpy(value, v);
            break;
        }
    }
    v = trim(value);
    if (size <= 0) return 0;
    strncpy(ret, v, size - 1);
    ret[size - 1] = 0;
    return (int)strlen(ret);
}

int WritePrivateProfileString(const char *app, const char *key, const char *value, const char *file)
{
    static char lines[MAX_LINES][LINE_LEN];
    char path[LINE_LEN];
    int n = read_lines(file, lines), i, in = 0, at = -1, last = -1;
    FILE *f;
    for (i = 0; i < n; i++) {
        if (is_section(lines[i], NULL)) {
            in = is_section(lines[i], app);
            if (in) last = i;
        } else if (in) {
            if (key_value(lines[i], key)) { at = i; break; }
            if (*trim(strcpy(path, lines[i]))) last = i;
        }
    }
    if (at < 0) {
        if (last < 0) {
            if (n + 2 > MAX_LINES) return 0;
            snprintf(lines[n++], LINE_LEN, "[%s]", app);
            at = n++;
        } else {
            if (n + 1 > MAX_LINES) return 0;
            at = last + 1;
            memmove(lines[at + 1], lines[at], (size_t)(n - at) * LINE_LEN);
            n++;
        }
    }
    snprintf(lines[at], LINE_LEN, "%s=%s", key, value ? value : "");
    unix_path(path, file, sizeof path);
    f = fopen(path, "w");
    if (!f) return 0;
    for (i = 0; i < n; i++) fprintf(f, "%s\r\n", lines[i]);
    fclose(f);
    return 1;
}

/* Splits an absolute path into its parts; returns their count, or -1 for a relative path. */
static int split_path(char *path, char *parts[], int max)
{
    int n = 0;
    char *p;
    if (path[0] != '/') return -1;
    for (p = strtok(path, "/"); p && n < max; p = strtok(NULL, "/"))
        if (strcmp(p, ".") != 0) parts[n++] = p;
    return n;
}

int PathRelativePathTo(char *out, const char *from, int attrFrom, const char *to, int attrTo)
{
    char a[LINE_LEN], b[LINE_LEN], res[LINE_LEN];
    char *pa[128], *pb[128];
    int na, nb, c = 0, i;
    (void)attrTo;
    unix_path(a, from, sizeof a);
    unix_path(b, to, sizeof b);
    na = split_path(a, pa, 128);
    nb = split_path(b, pb, 128);
    if (na < 0 || nb < 0) return 0;
    if (!(attrFrom & 0x10) && na > 0) na--; /* a file: relate to its folder */
    while (c < na && c < nb && strcmp(pa[c], pb[c]) == 0) c++;
    strcpy(res, c == na ? "." : "..");
    for (i = c + 1; i < na; i++) strcat(res, "/..");
    for (i = c; i < nb; i++) {
        if (strlen(res) + strlen(pb[i]) + 2 > 260) return 0;
        strcat(res, "/");
        strcat(res, pb[i]);
    }
    strcpy(out, res);
    return 1;
}

/* The sound device: plays nothing, and answers TRUE only for a RIFF/WAVE image or file. */
int sndPlaySoundA(const char *sound, unsigned int flags)
{
    char head[12], path[LINE_LEN];
    FILE *f;
    if (!sound) return 0;
    if (flags & 4) {
        memcpy(head, sound, sizeof head);
    } else {
        unix_path(path, sound, sizeof path);
        f = fopen(path, "rb");
        if (!f) return 0;
        if (fread(head, 1, sizeof head, f) != sizeof head) memset(head, 0, sizeof head);
        fclose(f);
    }
    return memcmp(head, "RIFF", 4) == 0 && memcmp(head + 8, "WAVE", 4) == 0;
}

typedef struct {
    short wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds;
} SYSTEMTIME;

static long long clock_offset_ms;

static long long host_ms(void)
{
    struct timeval tv;
    gettimeofday(&tv, NULL);
    return (long long)tv.tv_sec * 1000 + tv.tv_usec / 1000;
}

int GetSystemTime(SYSTEMTIME *st)
{
    long long ms = host_ms() + clock_offset_ms;
    time_t t = (time_t)(ms / 1000);
    struct tm tm;
    gmtime_r(&t, &tm);
    st->wYear = (short)(tm.tm_year + 1900);
    st->wMonth = (short)(tm.tm_mon + 1);
    st->wDayOfWeek = (short)tm.tm_wday;
    st->wDay = (short)tm.tm_mday;
    st->wHour = (short)tm.tm_hour;
    st->wMinute = (short)tm.tm_min;
    st->wSecond = (short)tm.tm_sec;
    st->wMilliseconds = (short)(ms % 1000);
    return 1;
}

int SetSystemTime(const SYSTEMTIME *st)
{
    struct tm tm;
    memset(&tm, 0, sizeof tm);
    tm.tm_year = st->wYear - 1900;
    tm.tm_mon = st->wMonth - 1;
    tm.tm_mday = st->wDay;
    tm.tm_hour = st->wHour;
    tm.tm_min = st->wMinute;
    tm.tm_sec = st->wSecond;
    clock_offset_ms = (long long)timegm(&tm) * 1000 + st->wMilliseconds - host_ms();
    return 1;
}
