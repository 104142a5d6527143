/* Stand-in for a device: the ID-card reader.
 * Environment input: SCAN_IDCARD = path of a UTF-8 text file of key=value lines describing the
 * card on the reader: name, sex, nation, birth, address, id, issue, start, end (dates yyyyMMdd;
 * "-", "." and "/" are dropped), photo = path of the holder's BMP photo, finger = path of the
 * fingerprint (an 8-bit 256x360 BMP, or a ready template file of 512/1024 bytes), finger2 = path
 * of a second fingerprint BMP (a card holds two templates). Relative paths are taken from the
 * card file's folder. The reader is present while SCAN_IDCARD is set; a card lies on it while the
 * file can be read.
 * Like the reader, it leaves files in the program folder (the folder of the program's assembly,
 * the first argument of the mono command line that is no option, as Application.StartupPath):
 * Read_Content writes FP.dat (the templates; empty for a card without finger), GetBmpPhotoExt
 * writes zp.bmp (a copy of the photo) and zp.jpg (a copy of the photo's ".jpg" sibling, when one
 * exists; no conversion). */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <limits.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

enum { NAME, SEX, NATION, BIRTH, ADDRESS, ID, ISSUE, START, END, PHOTO, FINGER, FINGER2, NFIELDS };
static const char *keys[NFIELDS] = { "name", "sex", "nation", "birth", "address", "id", "issue",
                                     "start", "end", "photo", "finger", "finger2" };
static char fields[NFIELDS][PATH_MAX];
static int have_card;

/* Whole file in memory (size in *len); NULL when it cannot be read. */
static unsigned char *read_all(const char *path, long *len)
{
    FILE *f = fopen(path, "rb");
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    unsigned char *b = malloc(n + 1);
    n = (long)fread(b, 1, n, f);
    fclose(f);
    b[n] = 0;
    *len = n;
    return b;
}

static int write_all(const char *path, const void *data, long len)
{
    FILE *f = fopen(path, "wb");
    if (!f) return 0;
    int ok = fwrite(data, 1, len, f) == (size_t)len;
    return fclose(f) == 0 && ok;
}

/* path of name in the program folder: that of the assembly mono runs (its first argument that is
 * no option), else that of this library */
static void program_file(const char *name, char *out)
{
    Dl_info info;
    char here[PATH_MAX] = ".", args[4096] = "";
    FILE *f = fopen("/proc/self/cmdline", "rb");
    size_t n = f ? fread(args, 1, sizeof args - 1, f) : 0;
    if (f) fclose(f);
    args[n] = 0;
    char *a = args + strlen(args) + 1;
    while (a < args + n && *a == '-') a += strlen(a) + 1;
    if (a < args + n && strrchr(a, '/'))
        snprintf(here, sizeof here, "%.*s", (int)(strrchr(a, '/') - a), a);
    else if (a >= args + n && dladdr((void *)program_file, &info) && info.dli_fname &&
             realpath(info.dli_fname, here))
        *strrchr(here, '/') = 0;
    snprintf(out, PATH_MAX, "%s/%s", here, name);
}

static int copy_file(const char *from, const char *to)
{
    long n;
    unsigned char *b = read_all(from, &n);
    int ok = b && write_all(to, b, n);
    free(b);
    return ok;
}

/* ---- fingerprint template: the same computation as ID_Fpr.c (keep in step) ---- */
#define W 256
#define H 360
#define BX 16
#define BY 32
#define MIN_VARIANCE 144.0

static unsigned rd16(const unsigned char *p) { return p[0] | p[1] << 8; }
static unsigned rd32(const unsigned char *p) { return p[0] | p[1] << 8 | p[2] << 16 | (unsigned)p[3] << 24; }

/* 8-bit palette BMP of W x H -> grey, rows top-down; 1 = done */
static int bmp_to_grey(const unsigned char *b, long n, unsigned char *grey)
{
    if (n < 54 || b[0] != 'B' || b[1] != 'M') return 0;
    unsigned off = rd32(b + 10), hdr = rd32(b + 14), colors = rd32(b + 46);
    int w = (int)rd32(b + 18), h = (int)rd32(b + 22), top_down = h < 0, stride = (W + 3) & ~3;
    if (h < 0) h = -h;
    if (colors == 0 || colors > 256) colors = 256;
    if (w != W || h != H || rd16(b + 28) != 8 || rd32(b + 30) != 0 ||
        off + (long)stride * H > n || 14 + hdr + colors * 4 > off) return 0;
    const unsigned char *pal = b + 14 + hdr;
    for (int y = 0; y < H; y++) {
        const unsigned char *row = b + off + (long)stride * (top_down ? y : H - 1 - y);
        for (int x = 0; x < W; x++) {
            const unsigned char *c = pal + 4 * (row[x] < colors ? row[x] : 0);
            grey[y * W + x] = (c[0] * 114 + c[1] * 587 + c[2] * 299) / 1000;
        }
    }
    return 1;
}

/* Fills tpl[512] as ID_Fpr.c describes; returns the number of foreground blocks. */
static int make_template(const unsigned char *img, unsigned char *tpl)
{
    double mean[BY][BX];
    int fg[BY][BX], count = 0;
    for (int by = 0; by < BY; by++)
        for (int bx = 0; bx < BX; bx++) {
            int x0 = bx * W / BX, x1 = (bx + 1) * W / BX, y0 = by * H / BY, y1 = (by + 1) * H / BY;
            double sum = 0, sq = 0, n = (x1 - x0) * (y1 - y0);
            for (int y = y0; y < y1; y++)
                for (int x = x0; x < x1; x++) {
                    sum += img[y * W + x];
                    sq += img[y * W + x] * img[y * W + x];
                }
            mean[by][bx] = sum / n;
            fg[by][bx] = sq / n - mean[by][bx] * mean[by][bx] >= MIN_VARIANCE;
            count += fg[by][bx];
        }
    memset(tpl, 0, 512);
    for (int cy = 0; cy < 2 * BY; cy++)
        for (int cx = 0; cx < 2 * BX; cx++) {
            int bx = cx / 2, by = cy / 2, i = cy * 2 * BX + cx;
            if (!fg[by][bx]) continue;
            int x0 = cx * W / (2 * BX), x1 = (cx + 1) * W / (2 * BX);
            int y0 = cy * H / (2 * BY), y1 = (cy + 1) * H / (2 * BY);
            double sum = 0;
            for (int y = y0; y < y1; y++)
                for (int x = x0; x < x1; x++) sum += img[y * W + x];
            int code = 2 | (sum / ((x1 - x0) * (y1 - y0)) > mean[by][bx]);
            tpl[i / 4] |= code << (2 * (i % 4));
        }
    return count;
}

/* FP.dat in the program folder from the finger files: each BMP gives one template; another first
 * file is taken as templates already (its first 1024 bytes at most); no finger leaves it empty. */
static void write_fp_dat(const char *finger, const char *finger2)
{
    char out[PATH_MAX];
    long n = 0, n2 = 0;
    unsigned char *b = *finger ? read_all(finger, &n) : NULL, tpl[1024];
    unsigned char *b2 = *finger2 ? read_all(finger2, &n2) : NULL;
    static unsigned char grey[W * H];
    program_file("FP.dat", out);
    if (b && bmp_to_grey(b, n, grey)) {
        make_template(grey, tpl);
        int two = b2 && bmp_to_grey(b2, n2, grey);
        if (two) make_template(grey, tpl + 512);
        write_all(out, tpl, two ? 1024 : 512);
    } else if (b && !(n >= 2 && b[0] == 'B' && b[1] == 'M')) {
        write_all(out, b, n > 1024 ? 1024 : n);
    } else {
        write_all(out, "", 0);
    }
    free(b);
    free(b2);
}

/* ---- the reader ---- */

int InitCommExt(void)
{
    const char *p = getenv("SCAN_IDCARD");
    return p && *p ? 1 : 0;
}

int CloseComm(void)
{
    return 1;
}

int Authenticate(void)
{
    const char *p = getenv("SCAN_IDCARD");
    FILE *f = p && *p ? fopen(p, "rb") : NULL;
    if (!f) return 0;
    fclose(f);
    return 1;
}

int Read_Content(int active)
{
    const char *path = getenv("SCAN_IDCARD");
    long n;
    char *text = path && *path ? (char *)read_all(path, &n) : NULL;
    have_card = text != NULL;
    if (!text) return 0;
    char dir[PATH_MAX];
    snprintf(dir, sizeof dir, "%s", path);
    char *slash = strrchr(dir, '/');
    if (slash) slash[1] = 0; else strcpy(dir, "./");

    memset(fields, 0, sizeof fields);
    char *p = strncmp(text, "\xEF\xBB\xBF", 3) == 0 ? text + 3 : text;
    for (char *line = strtok(p, "\r\n"); line; line = strtok(NULL, "\r\n")) {
        char *eq = strchr(line, '=');
        if (!eq) continue;
        char *k = line, *v = eq + 1, *e = eq;
        *eq = 0;
        while (*k == ' ' || *k == '\t') k++;
        while (e > k && (e[-1] == ' ' || e[-1] == '\t')) *--e = 0;
        while (*v == ' ' || *v == '\t') v++;
        for (e = v + strlen(v); e > v && (e[-1] == ' ' || e[-1] == '\t'); ) *--e = 0;
        for (int i = 0; i < NFIELDS; i++) {
            if (strcasecmp(k, keys[i]) != 0) continue;
            char *f = fields[i];
            if ((i == PHOTO || i == FINGER || i == FINGER2) && *v && *v != '/')
                snprintf(f, PATH_MAX, "%s%s", dir, v);
            else if (i == BIRTH || i == START || i == END) {
                for (; *v; v++)
                    if (!strchr("-./", *v) && f < fields[i] + PATH_MAX - 1) *f++ = *v;
            } else
                snprintf(f, PATH_MAX, "%s", v);
        }
    }
    free(text);
    write_fp_dat(fields[FINGER], fields[FINGER2]);
    return 1;
}

int GetBmpPhotoExt(void)
{
    char out[PATH_MAX], jpg[PATH_MAX];
    const char *photo = fields[PHOTO];
    if (!have_card || !*photo) return 0;
    program_file("zp.bmp", out);
    if (!copy_file(photo, out)) return 0;
    size_t n = strlen(photo);
    if (n > 4 && strcasecmp(photo + n - 4, ".bmp") == 0) {
        snprintf(jpg, sizeof jpg, "%.*s.jpg", (int)(n - 4), photo);
        program_file("zp.jpg", out);
        copy_file(jpg, out);
    }
    return 1;
}

/* Copies a field NUL-terminated into buf (cb bytes at most); 0 when no card was read. */
static int get_field(int i, char *buf, int cb)
{
    if (!buf || cb <= 0) return 0;
    snprintf(buf, cb, "%s", fields[i]);
    return have_card;
}

int getName(char *buf, int cb) { return get_field(NAME, buf, cb); }
int getSex(char *buf, int cb) { return get_field(SEX, buf, cb); }
int getNation(char *buf, int cb) { return get_field(NATION, buf, cb); }
int getBirthdate(char *buf, int cb) { return get_field(BIRTH, buf, cb); }
int getAddress(char *buf, int cb) { return get_field(ADDRESS, buf, cb); }
int getIDNum(char *buf, int cb) { return get_field(ID, buf, cb); }
int getIssue(char *buf, int cb) { return get_field(ISSUE, buf, cb); }
int getEffectedDate(char *buf, int cb) { return get_field(START, buf, cb); }
int getExpiredDate(char *buf, int cb) { return get_field(END, buf, cb); }
