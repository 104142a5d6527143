/* Stand-in for KHCAPDLLscan.dll: the document-camera driver (a device), a "plain camera".
 *
 * There are SCAN_CAMERAS cameras (ids 0..n-1), each with id "0c456366" and the formats
 * (code 1) 2592x1944, 1920x1080, 1280x960, 640x480. previewDeviceA opens the main camera,
 * previewDeviceB the secondary one: a thread then calls the callback about 10 times a second
 * with a 24-bit B,G,R top-down frame of the open size (stride 3*w) until CloseDeviceA/B.
 * Frames are the 24-bit BMP files of a folder in file-name order, each held a number of
 * seconds (then the list starts again), scaled (nearest pixel) to the open size; without
 * a folder or without BMP files in it, a grey frame with a white sheet in the middle.
 * The folder is listed again at every open; a file is read again at each of its turns, so
 * a file rewritten meanwhile (a new page under the camera) shows its new content.
 * Brightness (CAM_ProSetA prop 0) is added to the frames delivered. Also: rotation and
 * grey / black-and-white conversion of frames (rora*).
 *
 * Environment read:
 *   SCAN_CAMERAS         number of cameras (default 2)
 *   SCAN_CAMERA_DIR      folder of BMP files for the main camera (and the secondary one)
 *   SCAN_CAMERA2_DIR     folder of BMP files for the secondary camera (default SCAN_CAMERA_DIR)
 *   SCAN_CAMERA_SECONDS  seconds each BMP is shown (default 3, may be fractional)
 */
#include <dirent.h>
#include <pthread.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>

typedef void (*CamCallFunc)(void *frame, int w, int h);

struct prop { int min, max, step, def, flag, val; };   /* flag 1 = auto, else manual */

struct cam {
    pthread_t thread;
    int open;                   /* a thread was started and not yet joined */
    volatile int running;       /* cleared to stop the thread */
    int w, h;
    CamCallFunc cb;
    const char *env_dir;        /* name of the environment variable holding the folder */
    char **files;               /* full paths of the folder's 24-bit BMP files, sorted */
    int nfiles;
    double seconds;             /* time each file is shown */
    struct prop brightness;     /* CAM_ProGetA/SetA prop 0 */
    struct prop exposure;       /* CAM_CtlGetA/SetA prop 4, flag 1 = auto */
    struct prop focus;          /* CAM_CtlSetA prop 6, flag 1 = auto */
};

#define CAM_DEFAULTS \
    .brightness = { -64, 64, 1, 0, 0, 0 }, \
    .exposure = { -13, -1, 1, -6, 0, -6 }, \
    .focus = { 0, 255, 1, 0, 1, 0 }

static struct cam camA = { .env_dir = "SCAN_CAMERA_DIR", CAM_DEFAULTS };
static struct cam camB = { .env_dir = "SCAN_CAMERA2_DIR", CAM_DEFAULTS };

static int camera_count(void)
{
    const char *s = getenv("SCAN_CAMERAS");
    return s && *s ? atoi(s) : 2;
}

static double now(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return ts.tv_sec + ts.tv_nsec / 1e9;
}

/* ---- BMP files ---- */

static unsigned rd16(const unsigned char *p) { return p[0] | p[1] << 8; }
static int rd32(const unsigned char *p) { return (int)(p[0] | p[1] << 8 | p[2] << 16 | (unsigned)p[3] << 24); }

/* Reads the headers of an uncompressed 24-bit BMP; returns 1 and its data offset and size. */
static int bmp_header(FILE *f, int *offset, int *w, int *h)
{
    unsigned char hd[54];
    if (fread(hd, 1, 54, f) != 54 || hd[0] != 'B' || hd[1] != 'M')
        return 0;
    if (rd16(hd + 28) != 24 || rd32(hd + 30) != 0)
        return 0;
    *offset = rd32(hd + 10);
    *w = rd32(hd + 18);
    *h = rd32(hd + 22);             /* negative: rows stored top-down */
    return *w > 0 && *h != 0;
}

static int is_bmp24(const char *path)
{
    int off, w, h, ok;
    FILE *f = fopen(path, "rb");
    if (!f)
        return 0;
    ok = bmp_header(f, &off, &w, &h);
    fclose(f);
    return ok;
}

/* Loads a 24-bit BMP scaled to w x h into dst (B,G,R top-down, stride 3*w). */
static int load_scaled(const char *path, unsigned char *dst, int w, int h)
{
    int off, bw, bh, x, y, ok = 0;
    unsigned char *pix = NULL;
    FILE *f = fopen(path, "rb");
    if (!f)
        return 0;
    if (bmp_header(f, &off, &bw, &bh)) {
        int topdown = bh < 0;
        if (topdown)
            bh = -bh;
        size_t stride = ((size_t)bw * 3 + 3) & ~(size_t)3;
        pix = malloc(stride * bh);
        if (pix && fseek(f, off, SEEK_SET) == 0 && fread(pix, 1, stride * bh, f) == stride * bh) {
            for (y = 0; y < h; y++) {
                int sy = (int)((long long)y * bh / h);
                const unsigned char *row = pix + stride * (topdown ? sy : bh - 1 - sy);
                unsigned char *d = dst + (size_t)y * w * 3;
                for (x = 0; x < w; x++)
                    memcpy(d + x * 3, row + (size_t)((long long)x * bw / w) * 3, 3);
            }
            ok = 1;
        }
    }
    free(pix);
    fclose(f);
    return ok;
}

/* Grey background with a white sheet in the middle. */
static void blank_frame(unsigned char *dst, int w, int h)
{
    int x, y;
    for (y = 0; y < h; y++)
        for (x = 0; x < w; x++) {
            int sheet = x >= w / 5 && x < w - w / 5 && y >= h / 8 && y < h - h / 8;
            memset(dst + ((size_t)y * w + x) * 3, sheet ? 240 : 128, 3);
        }
}

static int by_name(const void *a, const void *b)
{
    return strcmp(*(char *const *)a, *(char *const *)b);
}

/* Lists the 24-bit BMP files of the camera's folder, in name order; reads the hold time. */
static void list_folder(struct cam *c)
{
    const char *dir = getenv(c->env_dir);
    const char *s;
    struct dirent *e;
    DIR *d;
    int i;

    for (i = 0; i < c->nfiles; i++)
        free(c->files[i]);
    free(c->files);
    c->files = NULL;
    c->nfiles = 0;
    s = getenv("SCAN_CAMERA_SECONDS");
    c->seconds = s && *s ? atof(s) : 3;
    if (c->seconds <= 0)
        c->seconds = 3;

    if ((!dir || !*dir) && c == &camB)
        dir = getenv(camA.env_dir);
    if (!dir || !*dir || !(d = opendir(dir)))
        return;
    while ((e = readdir(d))) {
        size_t n = strlen(e->d_name);
        if (n < 5 || strcasecmp(e->d_name + n - 4, ".bmp") != 0)
            continue;
        char *path = malloc(strlen(dir) + n + 2);
        sprintf(path, "%s/%s", dir, e->d_name);
        if (is_bmp24(path)) {
            c->files = realloc(c->files, (c->nfiles + 1) * sizeof *c->files);
            c->files[c->nfiles++] = path;
        } else {
            free(path);
        }
    }
    closedir(d);
    qsort(c->files, c->nfiles, sizeof *c->files, by_name);
}

/* ---- streaming ---- */

struct delivery { struct cam *c; unsigned char *frame; };

static void *deliver(void *arg)
{
    struct delivery *d = arg;
    d->c->cb(d->frame, d->c->w, d->c->h);
    return NULL;
}

/* Each frame is handed over from a short-lived thread, joined before the next frame: under
 * Mono a native thread that has called into the program counts as one of its threads as long
 * as it lives, and a camera left open would then keep the program from exiting. */
static void call_back(struct cam *c, unsigned char *frame)
{
    struct delivery d = { c, frame };
    pthread_t t;
    if (pthread_create(&t, NULL, deliver, &d) == 0)
        pthread_join(t, NULL);
}

static void *stream(void *arg)
{
    struct cam *c = arg;
    size_t n = (size_t)c->w * c->h * 3, i;
    unsigned char *base = malloc(n), *out = malloc(n);
    double start = now();
    long long shown = -1;

    while (c->running) {
        double t0 = now();
        long long turn = (long long)((t0 - start) / c->seconds);   /* one turn per hold time */
        int idx = c->nfiles ? (int)(turn % c->nfiles) : -1;
        unsigned char *frame = base;
        int b = c->brightness.val;

        if (turn != shown && (idx >= 0 || shown < 0)) {
            if (idx < 0 || !load_scaled(c->files[idx], base, c->w, c->h))
                blank_frame(base, c->w, c->h);
            shown = turn;
        }
        if (b != 0) {
            for (i = 0; i < n; i++) {
                int v = base[i] + b;
                out[i] = v < 0 ? 0 : v > 255 ? 255 : v;
            }
            frame = out;
        }
        call_back(c, frame);

        double rest = 0.1 - (now() - t0);
        if (rest > 0) {
            struct timespec ts = { 0, (long)(rest * 1e9) };
            nanosleep(&ts, NULL);
        }
    }
    free(base);
    free(out);
    return NULL;
}

static int close_cam(struct cam *c)
{
    if (c->open) {
        c->running = 0;
        pthread_join(c->thread, NULL);
        c->open = 0;
    }
    return 0;
}

static int open_cam(struct cam *c, int id, int w, int h, CamCallFunc cb)
{
    close_cam(c);
    if (id < 0 || id >= camera_count() || w <= 0 || h <= 0 || !cb)
        return -1;
    c->w = w;
    c->h = h;
    c->cb = cb;
    list_folder(c);
    c->running = 1;
    if (pthread_create(&c->thread, NULL, stream, c) != 0)
        return -1;
    c->open = 1;
    return 0;
}

int initdll(void) { return 1; }

int previewDeviceA(int id, int isJpg, int w, int h, CamCallFunc cb, int key)
{
    return open_cam(&camA, id, w, h, cb);
}

int previewDeviceB(int id, int mode, int w, int h, CamCallFunc cb, int key)
{
    return open_cam(&camB, id, w, h, cb);
}

int CloseDeviceA(void) { return close_cam(&camA); }
int CloseDeviceB(void) { return close_cam(&camB); }

/* ---- device description ---- */

int CAM_GetDevPID(int id, char *buf)
{
    if (id < 0 || id >= camera_count()) {
        buf[0] = 0;
        return -1;
    }
    strcpy(buf, "0c456366");
    return 0;
}

/* Fills fmt with (code, width, height) triples; returns their number. */
int CAM_EnumFormat(int id, int *fmt, char *path)
{
    static const int sizes[][2] = { { 2592, 1944 }, { 1920, 1080 }, { 1280, 960 }, { 640, 480 } };
    int i, n = sizeof sizes / sizeof sizes[0];
    if (id < 0 || id >= camera_count())
        return 0;
    for (i = 0; i < n; i++) {
        fmt[3 * i] = 1;
        fmt[3 * i + 1] = sizes[i][0];
        fmt[3 * i + 2] = sizes[i][1];
    }
    return n;
}

int CAM_showDLGA(void) { return 0; }
int CAM_showDLGB(void) { return 0; }

/* ---- properties of the main camera ---- */

static int get_prop(struct prop *p, int *min, int *max, int *step, int *def, int *flag, int *val)
{
    if (!p)
        return -1;
    *min = p->min;
    *max = p->max;
    *step = p->step;
    *def = p->def;
    *flag = p->flag;
    *val = p->val;
    return 0;
}

static int set_prop(struct prop *p, int val, int flag)
{
    if (!p)
        return -1;
    p->val = val < p->min ? p->min : val > p->max ? p->max : val;
    p->flag = flag;
    return 0;
}

static struct prop *amp_prop(int prop) { return prop == 0 ? &camA.brightness : NULL; }

static struct prop *ctl_prop(int prop)
{
    return prop == 4 ? &camA.exposure : prop == 6 ? &camA.focus : NULL;
}

int CAM_ProGetA(int prop, int *min, int *max, int *step, int *def, int *flag, int *val)
{
    return get_prop(amp_prop(prop), min, max, step, def, flag, val);
}

int CAM_ProSetA(int prop, int val, int flag) { return set_prop(amp_prop(prop), val, flag); }

int CAM_CtlGetA(int prop, int *min, int *max, int *step, int *def, int *flag, int *val)
{
    return get_prop(ctl_prop(prop), min, max, step, def, flag, val);
}

int CAM_CtlSetA(int prop, int val, int flag) { return set_prop(ctl_prop(prop), val, flag); }

/* ---- frame buffers ---- */

void *getbuf(int size) { return calloc((size_t)size + 1, 1); }
void *getbuf2(int size) { return calloc((size_t)size + 1, 1); }

/* ---- rotation and colour conversion of a 24-bit ww x hh frame ---- */

enum { COLOUR, GREY, BLACK };

static int luma(const unsigned char *p)   /* p = B, G, R */
{
    return (29 * p[0] + 150 * p[1] + 77 * p[2]) >> 8;
}

/* Otsu threshold of the frame's luma: pixels above it are white. */
static int otsu(const unsigned char *src, size_t n)
{
    double hist[256] = { 0 }, sum = 0, sumB = 0, wB = 0, best = -1;
    int t, th = 128;
    size_t i;
    for (i = 0; i < n; i++)
        hist[luma(src + i * 3)]++;
    for (t = 0; t < 256; t++)
        sum += t * hist[t];
    for (t = 0; t < 256; t++) {
        wB += hist[t];
        if (wB == 0)
            continue;
        double wF = n - wB;
        if (wF == 0)
            break;
        sumB += t * hist[t];
        double d = sumB / wB - (sum - sumB) / wF;
        if (wB * wF * d * d > best) {
            best = wB * wF * d * d;
            th = t;
        }
    }
    return th;
}

/* angle 0/90/180/270 clockwise; 90 and 270 give an hh x ww frame. */
static void rotate(const unsigned char *src, int ww, int hh, unsigned char *dst, int angle, int mode)
{
    int th = mode == BLACK ? otsu(src, (size_t)ww * hh) : 0;
    int x, y;
    for (y = 0; y < hh; y++)
        for (x = 0; x < ww; x++) {
            const unsigned char *s = src + ((size_t)y * ww + x) * 3;
            size_t o;
            if (angle == 90)
                o = (size_t)x * hh + (hh - 1 - y);
            else if (angle == 180)
                o = (size_t)(hh - 1 - y) * ww + (ww - 1 - x);
            else if (angle == 270)
                o = (size_t)(ww - 1 - x) * hh + y;
            else
                o = (size_t)y * ww + x;
            unsigned char *d = dst + o * 3;
            if (mode == COLOUR) {
                d[0] = s[0];
                d[1] = s[1];
                d[2] = s[2];
            } else {
                int l = luma(s);
                if (mode == BLACK)
                    l = l > th ? 255 : 0;
                d[0] = d[1] = d[2] = l;
            }
        }
}

void rora0(void *src, int ww, int hh, void *dst) { memcpy(dst, src, (size_t)ww * hh * 3); }
void rora90(void *src, int ww, int hh, void *dst) { rotate(src, ww, hh, dst, 90, COLOUR); }
void rora180(void *src, int ww, int hh, void *dst) { rotate(src, ww, hh, dst, 180, COLOUR); }
void rora270(void *src, int ww, int hh, void *dst) { rotate(src, ww, hh, dst, 270, COLOUR); }

void rora0Gray(void *src, int ww, int hh, void *dst) { rotate(src, ww, hh, dst, 0, GREY); }
void rora90Gray(void *src, int ww, int hh, void *dst) { rotate(src, ww, hh, dst, 90, GREY); }
void rora180Gray(void *src, int ww, int hh, void *dst) { rotate(src, ww, hh, dst, 180, GREY); }
void rora270Gray(void *src, int ww, int hh, void *dst) { rotate(src, ww, hh, dst, 270, GREY); }

void rora0Black(void *src, int ww, int hh, void *dst) { rotate(src, ww, hh, dst, 0, BLACK); }
void rora90Black(void *src, int ww, int hh, void *dst) { rotate(src, ww, hh, dst, 90, BLACK); }
void rora180Black(void *src, int ww, int hh, void *dst) { rotate(src, ww, hh, dst, 180, BLACK); }
void rora270Black(void *src, int ww, int hh, void *dst) { rotate(src, ww, hh, dst, 270, BLACK); }
