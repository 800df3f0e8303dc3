/* Stand-in for the Windows kernel32.dll and user32.dll entry points that the program calls
 * (built as libkernel32.so and libuser32.so): a plain stand-in of the OS so the program's own code
 * runs under Mono; not the real Windows API. lstrlenA and lstrlenW count for real,
 * LoadLibrary/FreeLibrary load and free for real (dlopen/dlclose), and the window calls answer
 * "no window". */
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

int lstrlenA(const char *s) { return s ? (int)strlen(s) : 0; }
int lstrlenW(const unsigned short *s) { int n = 0; while (s && s[n]) n++; return n; }

/* Directory of the running program: the first ".exe" argument on Mono's command line. */
static void exedir(char *dir, size_t n)
{
    char buf[8192];
    size_t len;
    FILE *fp = fopen("/proc/self/cmdline", "rb");
    snprintf(dir, n, ".");
    if (!fp) return;
    len = fread(buf, 1, sizeof buf - 1, fp);
    fclose(fp);
    buf[len] = 0;
    for (char *a = buf; a < buf + len; a += strlen(a) + 1) {
        size_t l = strlen(a);
        char *slash = strrchr(a, '/');
        if (l > 4 && !strcasecmp(a + l - 4, ".exe")) {
            if (slash) snprintf(dir, n, "%.*s", (int)(slash - a), a);
            return;
        }
    }
}

/* A bare name is looked for as Windows does: beside the program, in the current directory, then
 * on the system's search path. Backslashes in a path become slashes. */
void *LoadLibrary(const char *name)
{
    char path[4096], dir[4096], full[8200];
    void *h;
    if (!name || !*name) return NULL;
    snprintf(path, sizeof path, "%s", name);
    for (char *p = path; *p; p++) if (*p == '\\') *p = '/';
    if (!strchr(path, '/')) {
        exedir(dir, sizeof dir);
        snprintf(full, sizeof full, "%s/%s", dir, path);
        if ((h = dlopen(full, RTLD_LAZY))) return h;
        snprintf(full, sizeof full, "./%s", path);
        if ((h = dlopen(full, RTLD_LAZY))) return h;
    }
    return dlopen(path, RTLD_LAZY);
}

int FreeLibrary(void *h) { return h && dlclose(h) == 0; }

int SendMessage(void *hwnd, int msg, int wparam, int lparam) { return 0; }
int FindWindowA(const char *cls, const char *title) { return 0; }
int ShowWindow(int hwnd, int cmd) { return 0; }
