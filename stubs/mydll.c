/* Stand-in for mydll.dll: the document camera's helper library.
 *  - the camera's key (a device): StartHidFunc; the key press is `kill -USR1 <pid>`, which
 *    sends the capture key (type 17) to the latest registered callback, from a thread;
 *  - image processing: window copy (catchData), row mirror (BitmapMirrorData), two frames stacked
 *    for the two-camera video (getvideoDataDouble);
 *  - bank-card reader and face SDK (devices): not present, they report "no card" / "no face".
 * Environment read: none.
 */
#include <pthread.h>
#include <semaphore.h>
#include <signal.h>
#include <string.h>

typedef void (*KeyCallFunc)(int type, int len);

/* ---- camera key ---- */

static KeyCallFunc volatile key_cb;
static sem_t key_sem;
static int key_started;

static void on_usr1(int sig)
{
    sem_post(&key_sem);             /* the handler only wakes the key thread */
}

static void *press_key(void *arg)
{
    KeyCallFunc cb = key_cb;
    if (cb)
        cb(17, 1);                  /* capture key */
    return NULL;
}

/* Waits for the key presses; each one is handed over from a short-lived thread, because under
 * Mono a native thread that has called into the program keeps it from exiting while it lives. */
static void *key_thread(void *arg)
{
    for (;;) {
        pthread_t t;
        if (sem_wait(&key_sem) != 0)
            continue;               /* interrupted by a signal */
        if (pthread_create(&t, NULL, press_key, NULL) == 0)
            pthread_join(t, NULL);
    }
    return NULL;
}

int StartHidFunc(KeyCallFunc cb)
{
    key_cb = cb;
    if (!key_started) {
        pthread_t t;
        struct sigaction sa;
        key_started = 1;
        sem_init(&key_sem, 0, 0);
        pthread_create(&t, NULL, key_thread, NULL);
        pthread_detach(t);
        memset(&sa, 0, sizeof sa);
        sa.sa_handler = on_usr1;
        sigemptyset(&sa.sa_mask);
        sa.sa_flags = SA_RESTART;
        sigaction(SIGUSR1, &sa, NULL);
    }
    return 1;
}

/* ---- image helpers (24 bits per pixel, B,G,R) ---- */

/* Copies the w x h window at (x, y) of a srcW x srcH image to dst (stride 3*w).
 * Rows go forward, so dst may be src itself. */
int catchData(void *src, void *dst, int w, int h, int x, int y, int srcW, int srcH)
{
    int r;
    for (r = 0; r < h; r++)
        memmove((char *)dst + (size_t)r * w * 3,
                (char *)src + ((size_t)(y + r) * srcW + x) * 3, (size_t)w * 3);
    return 0;
}

/* Mirrors every row (left <-> right) in place; rows are (3*w+3)&~3 bytes apart. */
int BitmapMirrorData(void *scan0, int w, int h, int type)
{
    size_t stride = ((size_t)w * 3 + 3) & ~(size_t)3;
    int x, y;
    for (y = 0; y < h; y++) {
        unsigned char *row = (unsigned char *)scan0 + stride * y;
        for (x = 0; x < w / 2; x++) {
            unsigned char t[3], *a = row + x * 3, *b = row + (w - 1 - x) * 3;
            memcpy(t, a, 3);
            memcpy(a, b, 3);
            memcpy(b, t, 3);
        }
    }
    return 0;
}

/* ---- bank-card reader: none ---- */

int InitBankCard(void) { return 0; }               /* not ready */
int GetBankCardNo(char *buf) { buf[0] = 0; return -2; }   /* no module */
int UninitBankCard(void) { return 0; }

/* ---- face SDK: none ---- */

int FaceSDK_InitAPI(void) { return 0; }
int FaceSDK_GetFeatrueAPIIDCard(unsigned char *fea) { return 0; }
int SetFaceCheckImg(unsigned char *fea, char *path) { return 0; }
int getFacefoint(int type) { return 0; }

/* ---- two-camera video ---- */

/* The w x h frame first above the w x h frame second (24bpp, stride 3*w) in bufo (w x 2h). */
int getvideoDataDouble(const void *first, const void *second, int w, int h, void *bufo)
{
    size_t n = (size_t)w * h * 3;
    if (!first || !second || !bufo) return -1;
    memcpy(bufo, first, n);
    memcpy((char *)bufo + n, second, n);
    return 0;
}
