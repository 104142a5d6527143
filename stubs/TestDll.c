/* Stands in for TestDll.dll: text orientation of a page photo given as a whole BMP file in memory
 * (8, 24 or 32 bpp). Hands on to nothing: plain C.
 * A plain heuristic, no text recognition: ink = pixels at or below the Otsu threshold (a 5% margin
 * is left out so that dark photo edges do not count). Text lines show as the direction whose ink
 * profile varies most (rows for horizontal lines, columns for vertical ones). Along the lines, the
 * end where the lines start is aligned (left-aligned or justified text, with short last lines of
 * paragraphs at the other end), so the end whose line ends vary less is taken as the start. */
#include <stdlib.h>
#include <string.h>

static unsigned rd32(const unsigned char *p) { return p[0] | p[1] << 8 | p[2] << 16 | (unsigned)p[3] << 24; }

static int cmp_int(const void *a, const void *b) { return *(const int *)a - *(const int *)b; }

/* mean absolute deviation from the median */
static double spread(int *v, int n)
{
    qsort(v, n, sizeof(int), cmp_int);
    double s = 0;
    for (int i = 0; i < n; i++)
        s += abs(v[i] - v[n / 2]);
    return s / n;
}

/* ink: w*h, 1 = ink. Splits the rows into text lines (runs of rows holding ink) and compares how
 * much the lines' left and right ends vary. Sets *n_lines; returns right spread - left spread
 * (> 0: the lines start on the left). *rowvar gets the row profile's variance / mean^2. */
static double line_ends(const unsigned char *ink, int w, int h, int *n_lines, double *rowvar)
{
    int *row = calloc(h, sizeof(int)), *left = malloc(sizeof(int) * h), *right = malloc(sizeof(int) * h);
    double s = 0, s2 = 0;
    for (int y = 0; y < h; y++) {
        for (int x = 0; x < w; x++)
            row[y] += ink[(size_t)y * w + x];
        s += row[y];
        s2 += (double)row[y] * row[y];
    }
    double mean = s / h;
    *rowvar = mean > 0 ? (s2 / h - mean * mean) / (mean * mean) : 0;

    int n = 0, noise = w / 200 + 1;
    for (int y = 0; y < h;) {
        if (row[y] <= noise) { y++; continue; }
        int y0 = y, l = w, r = -1;
        while (y < h && row[y] > noise) y++;
        if (y - y0 < 3)
            continue; /* too thin for a line of text */
        for (int yy = y0; yy < y; yy++)
            for (int x = 0; x < w; x++)
                if (ink[(size_t)yy * w + x]) {
                    if (x < l) l = x;
                    if (x > r) r = x;
                }
        left[n] = l;
        right[n] = r;
        n++;
    }
    *n_lines = n;
    double d = n >= 2 ? spread(right, n) - spread(left, n) : 0;
    free(row);
    free(left);
    free(right);
    return d;
}

/* Returns 0 upright, 1 text turned a quarter clockwise (top of the text to the right), 2 upside
 * down, 3 turned a quarter anticlockwise. Unclear cases give 0. */
int GetDirectionFromBMP(const unsigned char *f)
{
    if (f[0] != 'B' || f[1] != 'M')
        return 0;
    const unsigned char *bits = f + rd32(f + 10), *pal = f + 14 + rd32(f + 14);
    int w = (int)rd32(f + 18), h = (int)rd32(f + 22), bpp = f[28] | f[29] << 8;
    int topdown = h < 0;
    if (topdown)
        h = -h;
    if (w < 16 || h < 16 || (bpp != 8 && bpp != 24 && bpp != 32))
        return 0;
    size_t stride = ((size_t)w * bpp + 31) / 32 * 4;

    /* grey of the inner 90% of the picture */
    int x0 = w / 20, y0 = h / 20, gw = w - 2 * x0, gh = h - 2 * y0;
    unsigned char *g = malloc((size_t)gw * gh);
    double hist[256] = {0}, sum = 0;
    for (int y = 0; y < gh; y++) {
        int sy = y + y0;
        const unsigned char *line = bits + stride * (topdown ? sy : h - 1 - sy);
        for (int x = 0; x < gw; x++) {
            const unsigned char *p = bpp == 8 ? pal + 4 * line[x + x0] : line + (size_t)(x + x0) * (bpp / 8);
            int v = (29 * p[0] + 150 * p[1] + 77 * p[2]) >> 8;
            g[(size_t)y * gw + x] = (unsigned char)v;
            hist[v]++;
            sum += v;
        }
    }
    /* Otsu threshold; no clear ink/paper split -> nothing to tell */
    double n = (double)gw * gh, n0 = 0, s0 = 0, best = -1, diff = 0;
    int th = 0;
    for (int t = 0; t < 255; t++) {
        n0 += hist[t];
        s0 += t * hist[t];
        if (n0 == 0 || n0 == n)
            continue;
        double m0 = s0 / n0, m1 = (sum - s0) / (n - n0), b = n0 * (n - n0) * (m1 - m0) * (m1 - m0);
        if (b > best) { best = b; th = t; diff = m1 - m0; }
    }
    if (best < 0 || diff < 40) {
        free(g);
        return 0;
    }
    unsigned char *ink = malloc((size_t)gw * gh), *inkT = malloc((size_t)gw * gh);
    for (int y = 0; y < gh; y++)
        for (int x = 0; x < gw; x++)
            inkT[(size_t)x * gh + y] = ink[(size_t)y * gw + x] = g[(size_t)y * gw + x] <= th;

    int nh, nv;
    double varh, varv;
    double dh = line_ends(ink, gw, gh, &nh, &varh);  /* rows: horizontal lines, left/right ends */
    double dv = line_ends(inkT, gh, gw, &nv, &varv); /* columns: vertical lines, top/bottom ends */
    free(g);
    free(ink);
    free(inkT);
    if (varh >= varv)
        return dh >= 0 ? 0 : 2;
    if (dv == 0)
        return 0; /* fewer than two lines: unclear */
    return dv > 0 ? 1 : 3; /* lines starting at the top: text turned clockwise */
}
