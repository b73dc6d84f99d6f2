/* Stand-in for the few kernel32, user32, gdi32 and shell32 functions that the main program
 * declares (Windows DLLs that Mono has not). Mapped by <dllmap> in the program's .exe.config.
 * Each does the same work on Linux: Sleep sleeps, GlobalMemoryStatus reads /proc/meminfo,
 * GetDeviceCaps answers the screen width from the X display,
 * FindExecutable looks up the file's handler. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>
#include <sys/sysinfo.h>

/* kernel32: void Sleep(DWORD ms) */
void Sleep(int32_t ms)
{
    struct timespec ts;
    if (ms < 0) ms = 0;
    ts.tv_sec = ms / 1000;
    ts.tv_nsec = (long)(ms % 1000) * 1000000L;
    nanosleep(&ts, NULL);
}

/* kernel32: the 32-bit MEMORYSTATUS of the Declare (eight DWORDs); sizes are clipped to 4 GB - 1 */
typedef struct {
    uint32_t dwLength, dwMemoryLoad, dwTotalPhys, dwAvailPhys,
             dwTotalPageFile, dwAvailPageFile, dwTotalVirtual, dwAvailVirtual;
} MEMORYSTATUS;

static uint32_t clip(unsigned long long v) { return v > 0xFFFFFFFFull ? 0xFFFFFFFFu : (uint32_t)v; }

static unsigned long long meminfo(const char *key)
{
    char line[256];
    unsigned long long kb = 0, v;
    size_t n = strlen(key);
    FILE *f = fopen("/proc/meminfo", "r");
    if (!f) return 0;
    while (fgets(line, sizeof line, f))
        if (strncmp(line, key, n) == 0 && line[n] == ':' && sscanf(line + n + 1, "%llu", &v) == 1) { kb = v; break; }
    fclose(f);
    return kb * 1024ull;
}

void GlobalMemoryStatus(MEMORYSTATUS *ms)
{
    unsigned long long total = meminfo("MemTotal"), avail = meminfo("MemAvailable");
    unsigned long long swap = meminfo("SwapTotal"), swapfree = meminfo("SwapFree");
    if (!ms) return;
    ms->dwLength = sizeof *ms;
    ms->dwMemoryLoad = total ? (uint32_t)(100 - avail * 100 / total) : 0;
    ms->dwTotalPhys = clip(total);
    ms->dwAvailPhys = clip(avail);
    ms->dwTotalPageFile = clip(total + swap);
    ms->dwAvailPageFile = clip(avail + swapfree);
    ms->dwTotalVirtual = 0x7FFE0000u;   /* the user address space of a 32-bit process */
    ms->dwAvailVirtual = 0x7FFE0000u;
}

/* user32: the program calls ReleaseDC on pinned buffers it has freed already; there is no DC
 * to release, and 1 means released. */
intptr_t ReleaseDC(intptr_t hwnd, intptr_t hdc) { (void)hwnd; (void)hdc; return 1; }

/* gdi32: GetDeviceCaps; the program asks HORZRES (8) and DESKTOPHORZRES (118), the width of the
 * screen in pixels. Mono's hdc is not a Windows DC, so the width comes from xdpyinfo of $DISPLAY. */
#define HORZRES 8
#define DESKTOPHORZRES 118

static void screen_size(int *w, int *h)
{
    char line[256];
    FILE *p;
    *w = 1024; *h = 768;
    if (!getenv("DISPLAY")) return;
    p = popen("xdpyinfo 2>/dev/null", "r");
    if (!p) return;
    while (fgets(line, sizeof line, p)) {
        char *d = strstr(line, "dimensions:");
        if (d && sscanf(d + 11, "%dx%d", w, h) == 2) break;
    }
    pclose(p);
}

int32_t GetDeviceCaps(intptr_t hdc, int32_t index)
{
    int w, h;
    (void)hdc;
    switch (index) {
    case HORZRES: case DESKTOPHORZRES: screen_size(&w, &h); return w;
    default: return 0;
    }
}

/* shell32: FindExecutable(file, dir, result) puts the program that opens the file into result
 * (a StringBuilder of 255 chars, marshalled as ANSI) and returns > 32; 2 when the file is not
 * there, 31 when no program is associated. The handler comes from xdg-mime. The file is a Windows
 * path: a backslash separates its folders, as '/' does here. */
int32_t FindExecutable(const char *file, const char *dir, char *result)
{
    char path[1024], cmd[1400], desk[256], line[1024];
    FILE *p;
    int found = 0;
    if (result) result[0] = 0;
    if (!file || !*file) return 2;
    if (file[0] != '/' && dir && *dir) snprintf(path, sizeof path, "%s/%s", dir, file);
    else snprintf(path, sizeof path, "%s", file);
    for (char *s = path; *s; s++) if (*s == '\\') *s = '/';
    if (access(path, F_OK) != 0) return 2;
    snprintf(cmd, sizeof cmd, "xdg-mime query default \"$(xdg-mime query filetype '%s' 2>/dev/null)\" 2>/dev/null", path);
    p = popen(cmd, "r");
    if (!p) return 31;
    desk[0] = 0;
    if (fgets(desk, sizeof desk, p)) desk[strcspn(desk, "\r\n")] = 0;
    pclose(p);
    if (!desk[0]) return 31;
    /* The .desktop file's Exec line names the program. */
    snprintf(cmd, sizeof cmd, "for d in ${XDG_DATA_HOME:-$HOME/.local/share} /usr/local/share /usr/share; do "
             "f=\"$d/applications/%s\"; [ -f \"$f\" ] && sed -n 's/^Exec=\\([^ ]*\\).*/\\1/p' \"$f\" | head -1 && break; done", desk);
    p = popen(cmd, "r");
    if (!p) return 31;
    if (fgets(line, sizeof line, p)) {
        line[strcspn(line, "\r\n")] = 0;
        if (line[0]) {
            char full[1100];
            if (line[0] != '/') {
                FILE *w;
                snprintf(cmd, sizeof cmd, "command -v '%s'", line);
                w = popen(cmd, "r");
                full[0] = 0;
                if (w) { if (fgets(full, sizeof full, w)) full[strcspn(full, "\r\n")] = 0; pclose(w); }
                if (!full[0]) snprintf(full, sizeof full, "%s", line);
            } else snprintf(full, sizeof full, "%s", line);
            if (result) { strncpy(result, full, 254); result[254] = 0; }
            found = 1;
        }
    }
    pclose(p);
    return found ? 42 : 31;
}
