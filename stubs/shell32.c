/* Stand-in for Windows itself: the shell32 functions the program calls.
 * ShellExecuteA and ShellExecuteEx(A) hand the file, folder or URL to `xdg-open` (started through
 * /bin/sh in the background, not waited for). A path has every "\" turned into "/".
 * Environment inputs: none (xdg-open is looked up on PATH). */
#define _GNU_SOURCE
#include <spawn.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/wait.h>

extern char **environ;

/* The program's SHELLEXECUTEINFO (src/FaceSDKAPI.vb), as marshalled on x86-64. */
struct shellexecuteinfo {
    int cbSize, fMask;
    void *hwnd;
    const char *lpVerb, *lpFile, *lpParameters, *lpDirectory;
    int nShow;
    void *hInstApp, *lpIDList;
    const char *lpClass;
    void *hkeyClass;
    int dwHotKey;
    void *hIcon, *hProcess;
};

/* Opens target with xdg-open without waiting for it; 1 when it was started. */
static int open_with_desktop(const char *target)
{
    char *t = strdup(target);
    if (!strstr(t, "://"))
        for (char *c = t; *c; c++)
            if (*c == '\\') *c = '/';
    /* sh puts xdg-open in the background and exits at once, so no child is left to reap. */
    char *argv[] = { "sh", "-c", "xdg-open \"$1\" >/dev/null 2>&1 &", "sh", t, NULL };
    pid_t pid;
    int ok = posix_spawn(&pid, "/bin/sh", NULL, NULL, argv, environ) == 0;
    if (ok) waitpid(pid, NULL, 0);
    free(t);
    return ok;
}

int ShellExecuteA(int hwnd, const char *op, const char *file, const char *params, const char *dir, int show)
{
    if (!file || !*file) return 2;              /* SE_ERR_FNF */
    return open_with_desktop(file) ? 42 : 2;    /* > 32 = success */
}

/* Verb "properties" opens the folder holding the file; any other verb opens the file itself. */
int ShellExecuteExA(struct shellexecuteinfo *info)
{
    if (!info || !info->lpFile || !*info->lpFile) return 0;
    char *target = strdup(info->lpFile);
    if (info->lpVerb && strcasecmp(info->lpVerb, "properties") == 0) {
        char *slash = NULL;
        for (char *c = target; *c; c++)
            if (*c == '\\' || *c == '/') slash = c;
        if (slash == target) slash[1] = 0;
        else if (slash) *slash = 0;
        else strcpy(target, ".");
    }
    int ok = open_with_desktop(target);
    free(target);
    info->hInstApp = (void *)(long)(ok ? 42 : 2);
    return ok;
}

int ShellExecuteEx(struct shellexecuteinfo *info)
{
    return ShellExecuteExA(info);
}
