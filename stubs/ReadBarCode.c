/* Stands in for ReadBarCode.dll: QrCodeRead reads a QR code in a 24bpp picture (B,G,R, stride 3w).
 * Hands on to Debian's libzbar (the picture is turned grey and scanned for QR codes only); the
 * text, which zbar gives as UTF-8, is handed back as GB2312/GB18030 bytes as the caller decodes it. */
#include <iconv.h>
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

/* out: 2049 bytes; gets the first QR code's text, "" when none. Returns 1 found, 0 none. */
int QrCodeRead(const unsigned char *img, int w, int h, char *out)
{
    unsigned char *grey = malloc((size_t)w * h);
    for (size_t i = 0; i < (size_t)w * h; i++)
        grey[i] = (29 * img[3 * i] + 150 * img[3 * i + 1] + 77 * img[3 * i + 2]) >> 8;

    zbar_image_scanner_t *sc = zbar_image_scanner_create();
    zbar_image_scanner_set_config(sc, 0, ZBAR_CFG_ENABLE, 0);
    zbar_image_scanner_set_config(sc, ZBAR_QRCODE, ZBAR_CFG_ENABLE, 1);
    zbar_image_t *im = zbar_image_create();
    zbar_image_set_format(im, zbar_fourcc('Y', '8', '0', '0'));
    zbar_image_set_size(im, w, h);
    zbar_image_set_data(im, grey, (unsigned long)w * h, zbar_image_free_data);

    out[0] = 0;
    int found = zbar_scan_image(sc, im) > 0;
    if (found)
        to_gb(zbar_symbol_get_data(zbar_image_first_symbol(im)), out, 2048);
    zbar_image_destroy(im);
    zbar_image_scanner_destroy(sc);
    return found;
}
