/* Stand-in for the fingerprint matching library (plain algorithm, no device).
 * Images are 256x360 8-bit grey, rows top-down. The image is cut into 16 x 32 blocks; a block is
 * foreground when its grey values vary (standard deviation >= 12), else background. A template is
 * 512 bytes = 2048 cells of 2 bits (each block split 2 x 2, cells row by row, 4 cells a byte, low
 * bits first): 0 = background, 2 = cell darker than its block's mean, 3 = lighter (the ridge
 * pattern). Similarity: over the cells that are foreground in either template, the share a where
 * both agree, mapped so that chance agreement (a = 0.5) gives 0: max(0, 2a - 1). The same image
 * gives 1.0, a different finger about 0. termb.c computes FP.dat the same way (keep in step).
 * Environment inputs: none. */
#include <string.h>

#define W 256
#define H 360
#define BX 16
#define BY 32
#define MIN_VARIANCE 144.0

/* Fills tpl[512] (see the top of the file); returns the number of foreground blocks. */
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

int FP_Begin(void)
{
    return 1;
}

/* score[0] = 0-100: the share of the image that shows contrast (a finger). */
int FP_GetQualityScore(const unsigned char *raw, unsigned char *score)
{
    unsigned char tpl[512];
    int q = 120 * make_template(raw, tpl) / (BX * BY);
    score[0] = q > 100 ? 100 : q;
    return 1;
}

/* sim[0] = 0.0-1.0 between the template of raw and tpl (512 bytes). */
int FP_ImageMatch(const unsigned char *raw, const unsigned char *tpl, float *sim)
{
    unsigned char mine[512];
    int any = 0, agree = 0;
    make_template(raw, mine);
    for (int i = 0; i < 4 * 512; i++) {
        int a = mine[i / 4] >> (2 * (i % 4)) & 3, b = tpl[i / 4] >> (2 * (i % 4)) & 3;
        if (!(a & 2) && !(b & 2)) continue;
        any++;
        agree += a == b;
    }
    float s = any ? 2.0f * agree / any - 1.0f : 0.0f;
    sim[0] = s > 0 ? s : 0.0f;
    return 1;
}
