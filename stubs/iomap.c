/* Completes MONO_IOMAP=all for native code: libgdiplus opens image files itself (Image.FromFile,
 * Bitmap.Save), so a Windows-style "\" in the program's paths would reach the file system as a plain
 * character. Loaded with LD_PRELOAD by `make run` and `make test`, it turns every "\" into "/" in the
 * absolute paths given to fopen and open (libtiff uses open), as Mono does for managed file access. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <fcntl.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

/* A copy of path with "/" for "\", or NULL when path is not an absolute one holding a "\". */
static char *mapped(const char *path)
{
    if (!path || path[0] != '/' || !strchr(path, '\\'))
        return NULL;
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static FILE *open_file(const char *name, const char *path, const char *mode)
{
    FILE *(*real)(const char *, const char *) = dlsym(RTLD_NEXT, name);
    char *p = mapped(path);
    FILE *f = real(p ? p : path, mode);
    free(p);
    return f;
}

static int open_fd(const char *name, const char *path, int flags, va_list a)
{
    int (*real)(const char *, int, ...) = dlsym(RTLD_NEXT, name);
    mode_t mode = flags & (O_CREAT | O_TMPFILE) ? va_arg(a, mode_t) : 0;
    char *p = mapped(path);
    int fd = real(p ? p : path, flags, mode);
    free(p);
    return fd;
}

FILE *fopen(const char *path, const char *mode) { return open_file("fopen", path, mode); }
FILE *fopen64(const char *path, const char *mode) { return open_file("fopen64", path, mode); }
int open(const char *path, int flags, ...) { va_list a; va_start(a, flags); int fd = open_fd("open", path, flags, a); va_end(a); return fd; }
int open64(const char *path, int flags, ...) { va_list a; va_start(a, flags); int fd = open_fd("open64", path, flags, a); va_end(a); return fd; }
