/* Stands in for ImageBinarization.dll: background whitening of a 24bpp document photo,
 * bilinear upscaling of 24bpp frames, and a "paper present" check on an 8-bit grey frame.
 * Hands on to nothing: plain C. */
#include <stdlib.h>
#include <string.h>

/* In place on 24bpp w*h (B,G,R, stride 3w): the paper colour is estimated per block (per channel,
 * the level that 90% of the block's pixels do not exceed: text is the dark minority), interpolated
 * bilinearly between block centres, and each pixel is scaled so that the paper becomes white. */
int DelBackColor2(unsigned char *buf, int w, int h)
{
    int bs = (w < h ? w : h) / 16;
    if (bs < 16)
        bs = 16;
    int nbx = (w + bs - 1) / bs, nby = (h + bs - 1) / bs;
    float *bg = malloc(sizeof(float) * nbx * nby * 3);

    for (int by = 0; by < nby; by++)
        for (int bx = 0; bx < nbx; bx++) {
            int hist[3][256] = {{0}}, n = 0;
            for (int y = by * bs; y < (by + 1) * bs && y < h; y++)
                for (int x = bx * bs; x < (bx + 1) * bs && x < w; x++, n++)
                    for (int c = 0; c < 3; c++)
                        hist[c][buf[((size_t)y * w + x) * 3 + c]]++;
            for (int c = 0; c < 3; c++) {
                int v = 0, acc = 0;
                while (v < 255 && (acc += hist[c][v]) < n * 9 / 10)
                    v++;
                bg[(by * nbx + bx) * 3 + c] = v < 1 ? 1 : v;
            }
        }

    for (int y = 0; y < h; y++) {
        float fy = (y + 0.5f) / bs - 0.5f;
        if (fy < 0) fy = 0;
        if (fy > nby - 1) fy = nby - 1;
        int y0 = (int)fy, y1 = y0 + 1 < nby ? y0 + 1 : y0;
        float ay = fy - y0;
        for (int x = 0; x < w; x++) {
            float fx = (x + 0.5f) / bs - 0.5f;
            if (fx < 0) fx = 0;
            if (fx > nbx - 1) fx = nbx - 1;
            int x0 = (int)fx, x1 = x0 + 1 < nbx ? x0 + 1 : x0;
            float ax = fx - x0;
            unsigned char *p = buf + ((size_t)y * w + x) * 3;
            for (int c = 0; c < 3; c++) {
                float b = (1 - ay) * ((1 - ax) * bg[(y0 * nbx + x0) * 3 + c] + ax * bg[(y0 * nbx + x1) * 3 + c])
                        + ay * ((1 - ax) * bg[(y1 * nbx + x0) * 3 + c] + ax * bg[(y1 * nbx + x1) * 3 + c]);
                float v = p[c] * 255.0f / b;
                p[c] = v > 255 ? 255 : (unsigned char)v;
            }
        }
    }
    free(bg);
    return 0;
}

/* Bilinear resize of the 24bpp w*h image at src into dst, w2*h2 (stride 3*w2). */
int ImageInsert(const unsigned char *src, unsigned char *dst, int w, int h, int w2, int h2)
{
    if (!src || !dst || w <= 0 || h <= 0) /* the caller can pass Nothing and 0x0 */
        return 0;
    for (int y = 0; y < h2; y++) {
        float fy = (y + 0.5f) * h / h2 - 0.5f;
        if (fy < 0) fy = 0;
        int y0 = (int)fy;
        if (y0 > h - 1) y0 = h - 1;
        int y1 = y0 + 1 < h ? y0 + 1 : y0;
        float ay = fy - y0;
        if (ay > 1) ay = 1;
        for (int x = 0; x < w2; x++) {
            float fx = (x + 0.5f) * w / w2 - 0.5f;
            if (fx < 0) fx = 0;
            int x0 = (int)fx;
            if (x0 > w - 1) x0 = w - 1;
            int x1 = x0 + 1 < w ? x0 + 1 : x0;
            float ax = fx - x0;
            if (ax > 1) ax = 1;
            const unsigned char *a = src + ((size_t)y0 * w + x0) * 3, *b = src + ((size_t)y0 * w + x1) * 3;
            const unsigned char *c = src + ((size_t)y1 * w + x0) * 3, *d = src + ((size_t)y1 * w + x1) * 3;
            unsigned char *o = dst + ((size_t)y * w2 + x) * 3;
            for (int k = 0; k < 3; k++)
                o[k] = (unsigned char)((1 - ay) * ((1 - ax) * a[k] + ax * b[k]) + ay * ((1 - ax) * c[k] + ax * d[k]) + 0.5f);
        }
    }
    return 0;
}

/* 8-bit grey frame w*h: 0 = a sheet lies there. Split the grey levels at the Otsu threshold;
 * a sheet is present when the bright class covers at least a tenth of the frame and is at least
 * 40 levels brighter than the rest. 1 = no sheet. */
int CheckPaper(const unsigned char *img, int w, int h)
{
    double hist[256] = {0}, total = (double)w * h, sum = 0;
    for (size_t i = 0; i < (size_t)w * h; i++)
        hist[img[i]]++;
    for (int i = 0; i < 256; i++)
        sum += i * hist[i];
    double n0 = 0, s0 = 0, best = -1, m0b = 0, m1b = 0, n1b = 0;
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
            m0b = m0; m1b = m1; n1b = n1;
        }
    }
    return (best > 0 && n1b >= total / 10 && m1b - m0b >= 40) ? 0 : 1;
}
