/* Stand-in for Windows itself: the kernel32 functions the program calls.
 *   - GetPrivateProfileStringA / WritePrivateProfileStringA: INI files read and written for real
 *     on the path given (every "\" is turned into "/", as managed code does under MONO_IOMAP=all).
 *   - GetTickCount: milliseconds since boot.
 *   - LoadLibrary(A) / GetProcAddress / FreeLibrary: dlopen / dlsym / dlclose. A bare "X.dll" is
 *     looked up as libX.so in the folder of this library (the stand-ins sit beside the program).
 * Environment inputs: none. */
#define _GNU_SOURCE
#include <ctype.h>
#include <dlfcn.h>
#include <limits.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>

/* ---------- INI files ---------- */

static char *unix_path(const char *p)
{
    char *s = strdup(p), *c;
    for (c = s; *c; c++)
        if (*c == '\\') *c = '/';
    return s;
}

/* Whole file in memory, NUL-terminated; NULL when it cannot be read. */
static char *read_file(const char *path, long *len)
{
    char *p = unix_path(path);
    FILE *f = fopen(p, "rb");
    free(p);
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *buf = malloc(n + 1);
    n = (long)fread(buf, 1, n, f);
    fclose(f);
    buf[n] = 0;
    *len = n;
    return buf;
}

/* Trims spaces/tabs/CR at both ends of [*b, *e). */
static void trim(const char **b, const char **e)
{
    while (*b < *e && (**b == ' ' || **b == '\t')) (*b)++;
    while (*e > *b && ((*e)[-1] == ' ' || (*e)[-1] == '\t' || (*e)[-1] == '\r')) (*e)--;
}

static int same_name(const char *b, const char *e, const char *name)
{
    size_t n = strlen(name);
    return (size_t)(e - b) == n && strncasecmp(b, name, n) == 0;
}

/* One parsed line. kind: 0 other, 1 section header, 2 key=value. */
struct line { const char *start, *next; int kind; const char *nb, *ne, *vb, *ve; };

static void parse_line(const char *p, struct line *l)
{
    const char *end = strchr(p, '\n');
    l->start = p;
    l->next = end ? end + 1 : p + strlen(p);
    if (!end) end = l->next;
    const char *b = p, *e = end;
    trim(&b, &e);
    l->kind = 0;
    if (b < e && *b == '[') {
        const char *c = memchr(b, ']', e - b);
        if (c) { l->kind = 1; l->nb = b + 1; l->ne = c; trim(&l->nb, &l->ne); }
    } else if (b < e && *b != ';') {
        const char *eq = memchr(b, '=', e - b);
        if (eq) {
            l->kind = 2;
            l->nb = b; l->ne = eq; trim(&l->nb, &l->ne);
            l->vb = eq + 1; l->ve = e; trim(&l->vb, &l->ve);
        }
    }
}

static const char *skip_bom(const char *s)
{
    return strncmp(s, "\xEF\xBB\xBF", 3) == 0 ? s + 3 : s;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                             char *buf, int size, const char *file)
{
    const char *vb = def ? def : "", *ve = vb + strlen(vb);
    char *text = NULL;
    long len;
    if (size <= 0) return 0;
    while (ve > vb && ve[-1] == ' ') ve--;      /* Windows drops trailing blanks of the default */
    if (app && key && file && (text = read_file(file, &len))) {
        int in_section = 0;
        struct line l;
        for (const char *p = skip_bom(text); *p; p = l.next) {
            parse_line(p, &l);
            if (l.kind == 1) in_section = same_name(l.nb, l.ne, app);
            else if (l.kind == 2 && in_section && same_name(l.nb, l.ne, key)) {
                vb = l.vb; ve = l.ve;
                if (ve - vb >= 2 && (*vb == '"' || *vb == '\'') && ve[-1] == *vb) { vb++; ve--; }
                break;
            }
        }
    }
    int n = (int)(ve - vb);
    if (n > size - 1) n = size - 1;
    memcpy(buf, vb, n);
    buf[n] = 0;
    free(text);
    return n;
}

/* Sets key=value in [app] (value NULL removes the key); creates the file and section as needed.
 * Declared As Long by the program, hence the 64-bit result (1 = done, 0 = failed). */
int64_t WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    if (!app || !key || !file) return 0;
    long len = 0;
    char *text = read_file(file, &len);
    if (!text) text = calloc(1, 1);
    const char *start = skip_bom(text);
    const char *sec_end = NULL;     /* end of the last non-empty line of the section */
    const char *key_line = NULL, *key_next = NULL;
    int in_section = 0;
    struct line l;
    for (const char *p = start; *p; p = l.next) {
        parse_line(p, &l);
        if (l.kind == 1) {
            if (in_section) break;
            in_section = same_name(l.nb, l.ne, app);
            if (in_section) sec_end = l.next;
        } else if (in_section) {
            if (l.kind == 2 && same_name(l.nb, l.ne, key)) { key_line = l.start; key_next = l.next; break; }
            char c = l.start[strspn(l.start, " \t\r")];
            if (c != '\n' && c != 0) sec_end = l.next;      /* not a blank line */
        }
    }

    char *path = unix_path(file);
    FILE *f = fopen(path, "wb");
    free(path);
    if (!f) { free(text); return 0; }
    if (key_line) {                              /* replace (or drop) the existing line */
        fwrite(text, 1, key_line - text, f);
        if (value) fprintf(f, "%s=%s\r\n", key, value);
        fputs(key_next, f);
    } else if (sec_end) {                        /* add at the end of the section */
        fwrite(text, 1, sec_end - text, f);
        if (sec_end > start && sec_end[-1] != '\n') fputs("\r\n", f);
        if (value) fprintf(f, "%s=%s\r\n", key, value);
        fputs(sec_end, f);
    } else {                                     /* new section at the end of the file */
        fputs(text, f);
        if (value) {
            if (len > 0 && text[len - 1] != '\n') fputs("\r\n", f);
            fprintf(f, "[%s]\r\n%s=%s\r\n", app, key, value);
        }
    }
    fclose(f);
    free(text);
    return 1;
}

/* ---------- time ---------- */

int GetTickCount(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_BOOTTIME, &ts);
    return (int)(uint32_t)((uint64_t)ts.tv_sec * 1000 + ts.tv_nsec / 1000000);
}

/* ---------- libraries ---------- */

void *LoadLibraryA(const char *name)
{
    if (!name || !*name) return NULL;
    char *p = unix_path(name);
    void *h = NULL;
    if (strchr(p, '/')) {
        h = dlopen(p, RTLD_NOW);
    } else {
        size_t n = strlen(p);
        if (n > 4 && strcasecmp(p + n - 4, ".dll") == 0) p[n - 4] = 0;
        char here[PATH_MAX], file[PATH_MAX + 300];
        Dl_info info;
        if (dladdr((void *)LoadLibraryA, &info) && info.dli_fname && realpath(info.dli_fname, here)) {
            *strrchr(here, '/') = 0;
            snprintf(file, sizeof file, "%s/lib%s.so", here, p);
            h = dlopen(file, RTLD_NOW);
        }
        if (!h) {
            snprintf(file, sizeof file, "lib%s.so", p);
            h = dlopen(file, RTLD_NOW);
        }
    }
    free(p);
    return h;
}

void *LoadLibrary(const char *name)
{
    return LoadLibraryA(name);
}

void *GetProcAddress(void *lib, const char *name)
{
    return lib && name ? dlsym(lib, name) : NULL;
}

int FreeLibrary(void *lib)
{
    return lib ? dlclose(lib) == 0 : 0;
}
