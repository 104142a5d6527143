/* Stands in for PDFDLL.dll, a PDF writer with one global document: pdf_init starts it,
 * pdf_addPage adds a page from a JPEG file, pdf_save writes it. Each JPEG is embedded unchanged
 * (/DCTDecode image) and fills its page; page size = pixels / DPI * 72 points, with the DPI read from
 * the JPEG's JFIF header (96 when it has none). A document without pages is written with one blank
 * A4 page, so that every reader takes the file.
 * Hands on to nothing but the C library (iconv turns the GB2312 path bytes into the UTF-8 names
 * that the files have here). */
#include <iconv.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef struct {
    unsigned char *data;
    long len;
    int w, h, comps;
    double pw, ph; /* page size in points */
} page;

static page *pages;
static int npages;

/* The caller passes the bytes of Encoding("gb2312").GetBytes(path): no NUL at the end and no length.
 * They come in a Mono managed byte array, whose element count is the size_t just before element 0
 * (Mono's array layout), so that is where the length is read from. The GB2312 text is turned into
 * UTF-8 (raw bytes if that fails) and every "\" into "/". */
static char *path_from(const unsigned char *p)
{
    size_t n = ((const size_t *)p)[-1];
    char *out = malloc(4 * n + 1), *in = malloc(n + 1);
    memcpy(in, p, n);
    in[n] = 0;
    char *ip = in, *op = out;
    size_t il = n, ol = 4 * n;
    iconv_t cd = iconv_open("UTF-8", "GB18030");
    if (cd == (iconv_t)-1 || iconv(cd, &ip, &il, &op, &ol) == (size_t)-1) {
        memcpy(out, in, n + 1);
        op = out + n;
    }
    if (cd != (iconv_t)-1)
        iconv_close(cd);
    *op = 0;
    free(in);
    for (char *c = out; *c; c++)
        if (*c == '\\')
            *c = '/';
    return out;
}

int pdf_init(void)
{
    for (int i = 0; i < npages; i++)
        free(pages[i].data);
    free(pages);
    pages = NULL;
    npages = 0;
    return 1;
}

/* Reads the whole JPEG now (the caller deletes or overwrites the file right after).
 * Returns 1 when the page was added, 0 when the file cannot be read or is no JPEG. */
int pdf_addPage(const unsigned char *name)
{
    char *path = path_from(name);
    FILE *f = fopen(path, "rb");
    free(path);
    if (!f)
        return 0;
    fseek(f, 0, SEEK_END);
    long len = ftell(f);
    fseek(f, 0, SEEK_SET);
    unsigned char *d = malloc(len > 0 ? len : 1);
    if (len < 4 || fread(d, 1, len, f) != (size_t)len || d[0] != 0xFF || d[1] != 0xD8) {
        fclose(f);
        free(d);
        return 0;
    }
    fclose(f);

    /* walk the markers: JFIF density (APP0) and size/components (SOFn) */
    int w = 0, h = 0, comps = 0;
    double dx = 0, dy = 0;
    for (long i = 2; i + 4 <= len && !w;) {
        if (d[i] != 0xFF) { i++; continue; }
        int m = d[i + 1];
        if (m == 0xFF || m == 0x01 || (m >= 0xD0 && m <= 0xD8)) { i += 2; continue; } /* no segment */
        long seg = d[i + 2] << 8 | d[i + 3];
        const unsigned char *s = d + i + 4;
        if (m == 0xE0 && seg >= 14 && i + 4 + 12 <= len && !memcmp(s, "JFIF", 5)) {
            int unit = s[7], x = s[8] << 8 | s[9], y = s[10] << 8 | s[11];
            if (unit == 1 || unit == 2) {
                dx = unit == 2 ? x * 2.54 : x;
                dy = unit == 2 ? y * 2.54 : y;
            }
        } else if (m >= 0xC0 && m <= 0xCF && m != 0xC4 && m != 0xC8 && m != 0xCC && i + 4 + 6 <= len) {
            h = s[1] << 8 | s[2];
            w = s[3] << 8 | s[4];
            comps = s[5];
        }
        i += 2 + seg;
    }
    if (!w || !h) {
        free(d);
        return 0;
    }
    if (dx <= 0) dx = 96;
    if (dy <= 0) dy = 96;
    pages = realloc(pages, sizeof(page) * (npages + 1));
    pages[npages++] = (page){d, len, w, h, comps, w / dx * 72, h / dy * 72};
    return 1;
}

/* A number with two decimals, written without printf's %f, whose decimal sign follows the locale. */
static const char *num(char *s, double v)
{
    long c = (long)(v * 100 + 0.5);
    sprintf(s, "%ld.%02ld", c / 100, c % 100);
    return s;
}

/* Writes the document to name (overwriting). Returns 1 when written, 0 when the file cannot be made. */
int pdf_save(const unsigned char *name)
{
    char *path = path_from(name);
    FILE *f = fopen(path, "wb");
    free(path);
    if (!f)
        return 0;
    /* objects: 1 catalog, 2 page tree, then per page: page, image, contents */
    int n = npages ? npages : 1, nobj = npages ? 2 + 3 * n : 3;
    long *off = malloc(sizeof(long) * (nobj + 1));
    char a[32], b[32];

    fputs("%PDF-1.4\n%\xE2\xE3\xCF\xD3\n", f);
    off[1] = ftell(f);
    fputs("1 0 obj\n<< /Type /Catalog /Pages 2 0 R >>\nendobj\n", f);
    off[2] = ftell(f);
    fputs("2 0 obj\n<< /Type /Pages /Kids [", f);
    for (int i = 0; i < n; i++)
        fprintf(f, " %d 0 R", 3 + 3 * i);
    fprintf(f, " ] /Count %d >>\nendobj\n", n);

    if (!npages) { /* the blank A4 page of an empty document */
        off[3] = ftell(f);
        fputs("3 0 obj\n<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << >> >>\nendobj\n", f);
    }
    for (int i = 0; i < npages; i++) {
        page *p = &pages[i];
        int o = 3 + 3 * i;
        char content[128];
        int clen = snprintf(content, sizeof content, "q %s 0 0 %s 0 0 cm /Im0 Do Q\n", num(a, p->pw), num(b, p->ph));
        off[o] = ftell(f);
        fprintf(f, "%d 0 obj\n<< /Type /Page /Parent 2 0 R /MediaBox [0 0 %s %s] "
                   "/Resources << /XObject << /Im0 %d 0 R >> >> /Contents %d 0 R >>\nendobj\n",
                o, a, b, o + 1, o + 2);
        off[o + 1] = ftell(f);
        fprintf(f, "%d 0 obj\n<< /Type /XObject /Subtype /Image /Width %d /Height %d /ColorSpace %s "
                   "/BitsPerComponent 8 /Filter /DCTDecode /Length %ld >>\nstream\n",
                o + 1, p->w, p->h,
                p->comps == 1 ? "/DeviceGray" : p->comps == 4 ? "/DeviceCMYK /Decode [1 0 1 0 1 0 1 0]" : "/DeviceRGB",
                p->len);
        fwrite(p->data, 1, p->len, f);
        fputs("\nendstream\nendobj\n", f);
        off[o + 2] = ftell(f);
        fprintf(f, "%d 0 obj\n<< /Length %d >>\nstream\n%sendstream\nendobj\n", o + 2, clen, content);
    }

    long xref = ftell(f);
    fprintf(f, "xref\n0 %d\n0000000000 65535 f \n", nobj + 1);
    for (int i = 1; i <= nobj; i++)
        fprintf(f, "%010ld 00000 n \n", off[i]);
    fprintf(f, "trailer\n<< /Size %d /Root 1 0 R >>\nstartxref\n%ld\n%%%%EOF\n", nobj + 1, xref);
    free(off);
    return fclose(f) == 0;
}
