/* Stand-in for the Windows kernel32.dll and user32.dll entry points that the program calls
 * (built as libkernel32.so and libuser32.so): a plain stand-in of the OS so the program's own code
 * runs under Mono; not the real Windows API. lstrlenA counts for real, LoadLibrary/FreeLibrary
 * load and free for real (dlopen/dlclose), and the window calls answer "no window". */
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

int lstrlenA(const char *s) { return s ? (int)strlen(s) : 0; }

/* Directory of the running program: the first ".exe" argument on Mono's command line. */
static int exedir(char *dir, size_t n)
{
    char buf[8192]; size_t len;
    FILE *fp = fopen("/proc/self/cmdline", "rb");
    if (!fp) return 0;
    len = fread(buf, 1, sizeof buf - 1, fp);
    fclose(fp);
    buf[len] = 0;
    for (char *a = buf; a < buf + len; a += strlen(a) + 1) {
        size_t l = strlen(a);
        if (l > 4 && !strcasecmp(a + l - 4, ".exe")) {
            char *slash = strrchr(a, '/');
            if (slash) snprintf(dir, n, "%.*s", (int)(slash - a), a); else snprintf(dir, n, ".");
            return 1;
        }
    }
    return 0;
}

/* Loads the library as given, then beside the program; Windows names ("x.dll", backslashes) are
 * also tried in their Linux forms ("x.so", "libx.so"). */
void *LoadLibrary(const char *name)
{
    char path[8400], base[4096], dir[4096], cand[3][4200];
    void *h;
    if (!name || !*name) return NULL;
    snprintf(path, sizeof path, "%s", name);
    for (char *p = path; *p; p++) if (*p == '\\') *p = '/';
    if ((h = dlopen(path, RTLD_LAZY))) return h;
    const char *b = strrchr(path, '/') ? strrchr(path, '/') + 1 : path;
    snprintf(base, sizeof base, "%s", b);
    char *dot = strrchr(base, '.');
    int stem = dot && !strcasecmp(dot, ".dll") ? (int)(dot - base) : (int)strlen(base);
    snprintf(cand[0], sizeof cand[0], "%s", base);
    snprintf(cand[1], sizeof cand[1], "%.*s.so", stem, base);
    snprintf(cand[2], sizeof cand[2], "lib%.*s.so", stem, base);
    int havedir = exedir(dir, sizeof dir);
    for (int i = 0; i < 3; i++) {
        if (havedir) {
            snprintf(path, sizeof path, "%s/%s", dir, cand[i]);
            if ((h = dlopen(path, RTLD_LAZY))) return h;
        }
        if (i && (h = dlopen(cand[i], RTLD_LAZY))) return h;
    }
    return NULL;
}

int FreeLibrary(void *h) { return h && dlclose(h) == 0; }

int SendMessage(void *hwnd, int msg, int wparam, int lparam) { return 0; }
int FindWindowA(const char *cls, const char *title) { return 0; }
int ShowWindow(int hwnd, int cmd) { return 0; }
