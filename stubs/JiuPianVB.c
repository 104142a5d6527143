/* Stands in for JiuPianVB.dll: finds the sheets (bright, on a darker desk) in a 24bpp camera frame
 * and reports each as the four corners of its smallest enclosing (rotated) rectangle, for deskew
 * and crop. Hands on to nothing: plain C. */
#include <math.h>
#include <stdlib.h>
#include <string.h>

typedef struct { double x, y; } pt;

static double cross(pt o, pt a, pt b)
{
    return (a.x - o.x) * (b.y - o.y) - (a.y - o.y) * (b.x - o.x);
}

static int cmp_pt(const void *a, const void *b)
{
    const pt *p = a, *q = b;
    if (p->x != q->x)
        return p->x < q->x ? -1 : 1;
    return (p->y > q->y) - (p->y < q->y);
}

/* Convex hull (monotone chain) of p[0..n) into hull (room for 2n); returns its size. */
static int convex_hull(pt *p, int n, pt *hull)
{
    int k = 0;
    qsort(p, n, sizeof(pt), cmp_pt);
    for (int i = 0; i < n; i++) {
        while (k >= 2 && cross(hull[k - 2], hull[k - 1], p[i]) <= 0) k--;
        hull[k++] = p[i];
    }
    for (int i = n - 2, t = k + 1; i >= 0; i--) {
        while (k >= t && cross(hull[k - 2], hull[k - 1], p[i]) <= 0) k--;
        hull[k++] = p[i];
    }
    return k - 1;
}

/* Smallest-area rectangle around the hull (one side lies on a hull edge). Its corners go to c in
 * the order top-left, top-right, bottom-right, bottom-left, with the top side the one whose
 * slope lies within +-45 degrees. */
static void min_rect(const pt *hull, int n, pt c[4])
{
    double best = -1, bux = 1, buy = 0;
    for (int i = 0; i < n; i++) {
        double dx = hull[(i + 1) % n].x - hull[i].x, dy = hull[(i + 1) % n].y - hull[i].y;
        double len = sqrt(dx * dx + dy * dy);
        if (len == 0)
            continue;
        double ux = dx / len, uy = dy / len, u0 = 1e18, u1 = -1e18, v0 = 1e18, v1 = -1e18;
        for (int j = 0; j < n; j++) {
            double u = hull[j].x * ux + hull[j].y * uy, v = -hull[j].x * uy + hull[j].y * ux;
            if (u < u0) u0 = u;
            if (u > u1) u1 = u;
            if (v < v0) v0 = v;
            if (v > v1) v1 = v;
        }
        if (best < 0 || (u1 - u0) * (v1 - v0) < best) {
            best = (u1 - u0) * (v1 - v0);
            bux = ux; buy = uy;
        }
    }
    /* turn the side direction by quarter turns until it points right within +-45 degrees */
    while (!(bux > 0 && fabs(buy) <= bux)) {
        double t = bux;
        bux = -buy; buy = t;
    }
    double vx = -buy, vy = bux; /* perpendicular, pointing down (y grows downwards) */
    double u0 = 1e18, u1 = -1e18, v0 = 1e18, v1 = -1e18;
    for (int j = 0; j < n; j++) {
        double u = hull[j].x * bux + hull[j].y * buy, v = hull[j].x * vx + hull[j].y * vy;
        if (u < u0) u0 = u;
        if (u > u1) u1 = u;
        if (v < v0) v0 = v;
        if (v > v1) v1 = v;
    }
    double us[4] = {u0, u1, u1, u0}, vs[4] = {v0, v0, v1, v1};
    for (int k = 0; k < 4; k++) {
        c[k].x = us[k] * bux + vs[k] * vx;
        c[k].y = us[k] * buy + vs[k] * vy;
    }
}

/* buf: 24bpp frame w*h (B,G,R, stride 3w). tmp: w*h+1 bytes of scratch. ste: grid step in pixels.
 * rv: 5 quads x 4 corners x (x, y), in ste units, x counted from the right edge (pixel x =
 * w - v*ste, pixel y = v*ste), corners top-left, top-right, bottom-right, bottom-left; quads are
 * the sheets from the largest down, unused quads zero. The four gates are not used.
 * Returns 0 when at least one sheet was found, 1 otherwise.
 * Method: grid of ste x ste block means; Otsu threshold; the 4-connected bright regions covering at
 * least 1% of the grid (and clearly brighter than the rest) are sheets; each one's convex hull gives
 * the smallest enclosing rectangle. */
int jiupian5_sub(const unsigned char *buf, unsigned char *tmp, int *rv, int w, int h, int ste,
                 int gate, int gate1, int gate2, int gate3)
{
    memset(rv, 0, 40 * sizeof(int));
    if (ste < 1)
        ste = 1;
    int gw = w / ste, gh = h / ste, n = gw * gh;
    if (gw < 2 || gh < 2)
        return 1;

    /* grid of block means, and its Otsu threshold */
    double hist[256] = {0}, sum = 0;
    for (int gy = 0; gy < gh; gy++)
        for (int gx = 0; gx < gw; gx++) {
            int s = 0;
            for (int y = gy * ste; y < (gy + 1) * ste; y++)
                for (int x = gx * ste; x < (gx + 1) * ste; x++) {
                    const unsigned char *p = buf + ((size_t)y * w + x) * 3;
                    s += (29 * p[0] + 150 * p[1] + 77 * p[2]) >> 8;
                }
            tmp[gy * gw + gx] = (unsigned char)(s / (ste * ste));
            hist[tmp[gy * gw + gx]]++;
            sum += tmp[gy * gw + gx];
        }
    double n0 = 0, s0 = 0, best = -1, diff = 0;
    int th = 127;
    for (int t = 0; t < 255; t++) {
        n0 += hist[t];
        s0 += t * hist[t];
        if (n0 == 0 || n0 == n)
            continue;
        double m0 = s0 / n0, m1 = (sum - s0) / (n - n0);
        double between = n0 * (n - n0) * (m1 - m0) * (m1 - m0);
        if (between > best) {
            best = between; th = t; diff = m1 - m0;
        }
    }
    if (best < 0 || diff < 40) /* no sheet stands out from the desk */
        return 1;
    for (int i = 0; i < n; i++)
        tmp[i] = tmp[i] > th; /* 1 = bright, not yet visited */

    int *queue = malloc(sizeof(int) * n);
    int *minx = malloc(sizeof(int) * gh), *maxx = malloc(sizeof(int) * gh);
    pt *pts = malloc(sizeof(pt) * (4 * gh + 1)), *hull = malloc(sizeof(pt) * (8 * gh + 2));
    int found = 0, sizes[5] = {0};
    pt quads[5][4];

    for (int seed = 0; seed < n; seed++) {
        if (tmp[seed] != 1)
            continue;
        int qn = 0;
        queue[qn++] = seed;
        tmp[seed] = 2;
        for (int qi = 0; qi < qn; qi++) {
            int i = queue[qi], x = i % gw, y = i / gw;
            int nb[4] = {x > 0 ? i - 1 : -1, x < gw - 1 ? i + 1 : -1, y > 0 ? i - gw : -1, y < gh - 1 ? i + gw : -1};
            for (int k = 0; k < 4; k++)
                if (nb[k] >= 0 && tmp[nb[k]] == 1) {
                    tmp[nb[k]] = 2;
                    queue[qn++] = nb[k];
                }
        }
        if (qn < n / 100 || (found == 5 && qn <= sizes[4]))
            continue;

        /* outline: the leftmost and rightmost cell of each row, as cell corners (grid units) */
        for (int y = 0; y < gh; y++) {
            minx[y] = gw;
            maxx[y] = -1;
        }
        for (int qi = 0; qi < qn; qi++) {
            int x = queue[qi] % gw, y = queue[qi] / gw;
            if (x < minx[y]) minx[y] = x;
            if (x > maxx[y]) maxx[y] = x;
        }
        int np = 0;
        for (int y = 0; y < gh; y++)
            if (maxx[y] >= 0) {
                pts[np++] = (pt){minx[y], y};
                pts[np++] = (pt){minx[y], y + 1};
                pts[np++] = (pt){maxx[y] + 1, y};
                pts[np++] = (pt){maxx[y] + 1, y + 1};
            }
        pt c[4];
        min_rect(hull, convex_hull(pts, np, hull), c);

        /* keep the five largest, largest first */
        int k = found < 5 ? found++ : 4;
        while (k > 0 && sizes[k - 1] < qn) {
            sizes[k] = sizes[k - 1];
            memcpy(quads[k], quads[k - 1], sizeof(quads[k]));
            k--;
        }
        sizes[k] = qn;
        memcpy(quads[k], c, sizeof(c));
    }

    for (int q = 0; q < found; q++)
        for (int k = 0; k < 4; k++) {
            rv[q * 8 + k * 2] = (int)lround((double)w / ste - quads[q][k].x);
            rv[q * 8 + k * 2 + 1] = (int)lround(quads[q][k].y);
        }
    free(queue);
    free(minx);
    free(maxx);
    free(pts);
    free(hull);
    return found ? 0 : 1;
}
