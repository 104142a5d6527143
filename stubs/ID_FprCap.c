/* Stand-in for a device: the fingerprint scanner.
 * Environment input: SCAN_FINGER = path of an 8-bit (palette) 256x360 BMP. While it names such a
 * file the scanner is present and that image is the finger lying on it; otherwise there is no
 * scanner (LIVESCAN_Init returns 0). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define W 256
#define H 360

static unsigned rd16(const unsigned char *p) { return p[0] | p[1] << 8; }
static unsigned rd32(const unsigned char *p) { return p[0] | p[1] << 8 | p[2] << 16 | (unsigned)p[3] << 24; }

/* Reads SCAN_FINGER into grey[W*H], rows top-down; 1 = done, 0 = no such image. */
static int load_finger(unsigned char *grey)
{
    const char *path = getenv("SCAN_FINGER");
    FILE *f = path && *path ? fopen(path, "rb") : NULL;
    if (!f) return 0;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    unsigned char *b = malloc(n > 54 ? n : 54);
    n = (long)fread(b, 1, n, f);
    fclose(f);
    int ok = 0;
    if (n >= 54 && b[0] == 'B' && b[1] == 'M') {
        unsigned off = rd32(b + 10), hdr = rd32(b + 14), colors = rd32(b + 46);
        int w = (int)rd32(b + 18), h = (int)rd32(b + 22);
        int top_down = h < 0, stride = (W + 3) & ~3;
        if (h < 0) h = -h;
        if (colors == 0 || colors > 256) colors = 256;
        if (w == W && h == H && rd16(b + 28) == 8 && rd32(b + 30) == 0 &&
            off + (long)stride * H <= n && 14 + hdr + colors * 4 <= off) {
            const unsigned char *pal = b + 14 + hdr;
            for (int y = 0; y < H; y++) {
                const unsigned char *row = b + off + (long)stride * (top_down ? y : H - 1 - y);
                for (int x = 0; x < W; x++) {
                    const unsigned char *c = pal + 4 * (row[x] < colors ? row[x] : 0);
                    grey[y * W + x] = (c[0] * 114 + c[1] * 587 + c[2] * 299) / 1000;
                }
            }
            ok = 1;
        }
    }
    free(b);
    return ok;
}

int LIVESCAN_Init(void)
{
    static unsigned char grey[W * H];
    return load_finger(grey);
}

int LIVESCAN_BeginCapture(int channel)
{
    return 1;
}

int LIVESCAN_EndCapture(int channel)
{
    return 1;
}

/* One frame of the scanner (about 10 a second; the caller polls without pausing). */
int LIVESCAN_GetFPRawData(int channel, unsigned char *raw)
{
    usleep(100000);
    return load_finger(raw);
}
