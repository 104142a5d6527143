/* Stands in for BarcodeDll.dll: skRecogBarcodeImage reads a barcode in a 24bpp camera frame
 * (B,G,R, stride 3w). Hands on to Debian's libzbar (frame turned grey, all of zbar's symbologies);
 * the answer is "<code>:<type>" (type = zbar's name, e.g. EAN-13), code turned from zbar's UTF-8
 * into GB2312/GB18030 bytes as the caller decodes it. */
#include <iconv.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <zbar.h>

/* UTF-8 text -> GB18030 into out (at most max bytes, NUL-terminated); raw bytes if iconv fails. */
static void to_gb(const char *text, char *out, size_t max)
{
    char *ip = (char *)text, *op = out;
    size_t il = strlen(text), ol = max;
    iconv_t cd = iconv_open("GB18030", "UTF-8");
    if (cd == (iconv_t)-1 || iconv(cd, &ip, &il, &op, &ol) == (size_t)-1) {
        strncpy(out, text, max);
        op = out + strnlen(out, max);
    }
    if (cd != (iconv_t)-1)
        iconv_close(cd);
    *op = 0;
}

/* out: 1025 bytes; gets "<code>:<type>" of the first barcode, "" when none. Returns 1 found, 0 none. */
int skRecogBarcodeImage(const unsigned char *img, int w, int h, char *out)
{
    unsigned char *grey = malloc((size_t)w * h);
    for (size_t i = 0; i < (size_t)w * h; i++)
        grey[i] = (29 * img[3 * i] + 150 * img[3 * i + 1] + 77 * img[3 * i + 2]) >> 8;

    zbar_image_scanner_t *sc = zbar_image_scanner_create();
    zbar_image_scanner_set_config(sc, 0, ZBAR_CFG_ENABLE, 1);
    zbar_image_t *im = zbar_image_create();
    zbar_image_set_format(im, zbar_fourcc('Y', '8', '0', '0'));
    zbar_image_set_size(im, w, h);
    zbar_image_set_data(im, grey, (unsigned long)w * h, zbar_image_free_data);

    out[0] = 0;
    int found = zbar_scan_image(sc, im) > 0;
    if (found) {
        const zbar_symbol_t *s = zbar_image_first_symbol(im);
        const char *type = zbar_get_symbol_name(zbar_symbol_get_type(s));
        to_gb(zbar_symbol_get_data(s), out, 1024 - strlen(type) - 1);
        strcat(out, ":");
        strcat(out, type);
    }
    zbar_image_destroy(im);
    zbar_image_scanner_destroy(sc);
    return found;
}
