/* Stands in for ToBlankWhite.dll, the camera frame helpers: grey, black-and-white (Otsu),
 * mean level, page bounds and frame comparison on 24bpp frames (B,G,R, top-down, stride 3*w).
 * Hands on to nothing: plain C. */
#include <stdlib.h>
#include <string.h>

static int luma(const unsigned char *p) /* p = B,G,R */
{
    return (29 * p[0] + 150 * p[1] + 77 * p[2]) >> 8;
}

/* The VB side only needs the address of the (pinned) array it passes. */
void *getptr(unsigned char *a)
{
    return a;
}

int getbuf(unsigned char *dst, const unsigned char *src, int w, int h)
{
    memcpy(dst, src, (size_t)w * h * 3);
    return 0;
}

/* In place: 24bpp -> 8-bit grey packed at the start of the buffer (stride w). */
int toGray8Bit(unsigned char *buf, int w, int h)
{
    size_t n = (size_t)w * h;
    for (size_t i = 0; i < n; i++)
        buf[i] = (unsigned char)luma(buf + 3 * i);
    return 0;
}

/* Otsu threshold of the window (x0,y0,dx,dy) of an 8-bit image: values <= result are the dark class. */
int otsu(const unsigned char *buf, int w, int h, int x0, int y0, int dx, int dy)
{
    double hist[256] = {0}, total = 0, sum = 0;
    for (int y = y0; y < y0 + dy && y < h; y++)
        for (int x = x0; x < x0 + dx && x < w; x++)
            hist[buf[(size_t)y * w + x]]++;
    for (int i = 0; i < 256; i++) {
        total += hist[i];
        sum += i * hist[i];
    }
    double n0 = 0, s0 = 0, best = -1;
    int th = 127;
    for (int t = 0; t < 255; t++) {
        n0 += hist[t];
        s0 += t * hist[t];
        double n1 = total - n0;
        if (n0 == 0 || n1 == 0)
            continue;
        double m0 = s0 / n0, m1 = (sum - s0) / n1;
        double between = n0 * n1 * (m0 - m1) * (m0 - m1);
        if (between > best) {
            best = between;
            th = t;
        }
    }
    return th;
}

/* In place on the 8-bit image: <= th -> 0 (ink), else 255. */
int toBlackWhite8Bit(unsigned char *buf, int w, int h, int th)
{
    size_t n = (size_t)w * h;
    for (size_t i = 0; i < n; i++)
        buf[i] = buf[i] <= th ? 0 : 255;
    return 0;
}

/* Mean grey level of a 24bpp frame. */
int get_average(const unsigned char *buf, int w, int h)
{
    size_t n = (size_t)w * h;
    unsigned long long s = 0;
    for (size_t i = 0; i < n; i++)
        s += luma(buf + 3 * i);
    return n ? (int)(s / n) : 0;
}

/* Bounds of the bright page on a darker desk: a pixel is "page" when brighter than gate (the
 * frame's mean level); the two classes must differ by at least `range` grey levels on average,
 * else there is no page. A column (row) belongs to the page when at least a tenth of its pixels
 * are bright. Found: rs[0..3] = left, right, top, bottom, returns 1. None: rs untouched, 0. */
int biankuang(const unsigned char *buf, int w, int h, int gate, int range, int *rs)
{
    int *col = calloc(w, sizeof(int)), *row = calloc(h, sizeof(int));
    unsigned long long sb = 0, nb = 0, sd = 0, nd = 0;
    for (int y = 0; y < h; y++)
        for (int x = 0; x < w; x++) {
            int l = luma(buf + ((size_t)y * w + x) * 3);
            if (l > gate) {
                sb += l; nb++;
                col[x]++; row[y]++;
            } else {
                sd += l; nd++;
            }
        }
    int found = 0;
    if (nb && nd && (long long)(sb / nb) - (long long)(sd / nd) >= range) {
        int l = 0, r = w - 1, t = 0, b = h - 1;
        while (l < w && col[l] < h / 10 + 1) l++;
        while (r >= 0 && col[r] < h / 10 + 1) r--;
        while (t < h && row[t] < w / 10 + 1) t++;
        while (b >= 0 && row[b] < w / 10 + 1) b--;
        if (l < r && t < b) {
            rs[0] = l; rs[1] = r; rs[2] = t; rs[3] = b;
            found = 1;
        }
    }
    free(col);
    free(row);
    return found;
}

/* Share (percent) of pixels whose difference stays within r1 percent of full scale, minus r2:
 * >= 0 means the frames are the same (at least r2 percent of the pixels unchanged). The current
 * frame is then kept in prev for the next call, as nothing else writes it. bpp = bytes per pixel. */
static int compare(const unsigned char *cur, unsigned char *prev, int w, int h, int r1, int r2, int bpp)
{
    size_t n = (size_t)w * h;
    int tol = r1 * 255 / 100;
    size_t same = 0;
    for (size_t i = 0; i < n; i++) {
        int d = 0;
        for (int c = 0; c < bpp; c++)
            d += abs(cur[i * bpp + c] - prev[i * bpp + c]);
        if (d <= tol * bpp)
            same++;
    }
    memcpy(prev, cur, n * bpp);
    return n ? (int)(same * 100 / n) - r2 : -r2;
}

/* 24bpp frames (Timer智能连拍). */
int CompareBuf(const unsigned char *cur, unsigned char *prev, int w, int h, int r1, int r2)
{
    return compare(cur, prev, w, h, r1, r2, 3);
}

/* 8-bit grey frames (CheckPaperAndFocus). */
int CompareBuf2(const unsigned char *cur, unsigned char *prev, int w, int h, int r1, int r2)
{
    return compare(cur, prev, w, h, r1, r2, 1);
}
