/* Completes MONO_IOMAP=all for native code: libgdiplus opens image files itself (Image.FromFile,
 * Bitmap.Save), so a Windows-style "\" in the program's paths would reach the file system as a plain
 * character. Loaded with LD_PRELOAD by `make run` and `make test`, it turns every "\" into "/" in the
 * absolute paths given to fopen, as Mono does for managed file access. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

static FILE *open_mapped(const char *name, const char *path, const char *mode)
{
    FILE *(*real)(const char *, const char *) = dlsym(RTLD_NEXT, name);
    if (!path || path[0] != '/' || !strchr(path, '\\'))
        return real(path, mode);
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    FILE *f = real(p, mode);
    free(p);
    return f;
}

FILE *fopen(const char *path, const char *mode) { return open_mapped("fopen", path, mode); }
FILE *fopen64(const char *path, const char *mode) { return open_mapped("fopen64", path, mode); }
