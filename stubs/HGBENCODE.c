/* Stand-in for the video encoder library; it hands the frames on to Debian's ffmpeg.
 * hgbenc_init starts `ffmpeg` (from PATH) reading raw 24-bit BGR top-down frames on a pipe and
 * writing MPEG-4 video at the given bitrate and frame rate to the file named (container from its
 * extension); hgbenc_video writes one frame; hgbenc_deinit closes the pipe and waits for ffmpeg.
 * Audio has no device here: the audio calls do nothing and the video is written without sound.
 * Environment inputs: none. */
#define _GNU_SOURCE
#include <errno.h>
#include <fcntl.h>
#include <spawn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/wait.h>
#include <unistd.h>

extern char **environ;

static pid_t encoder;        /* ffmpeg, 0 when none */
static int pipe_fd = -1;     /* its standard input */
static int width, height;

void hgbenc_deinit(void)
{
    if (pipe_fd >= 0) close(pipe_fd);
    if (encoder > 0) waitpid(encoder, NULL, 0);
    pipe_fd = -1;
    encoder = 0;
}

/* file: the UTF-8 path, NUL-terminated ("\" taken as "/"). Returns 0 when ffmpeg was started, -1
 * otherwise. */
int hgbenc_init(const char *file, int w, int h, int bitrate, int fps, int audioHz, int audioBps,
                int audioCh, int *size)
{
    hgbenc_deinit();
    if (!file || w <= 0 || h <= 0 || fps <= 0) return -1;
    char *path = strdup(file);
    for (char *c = path; *c; c++)
        if (*c == '\\') *c = '/';

    char sz[32], rate[16], br[16];
    snprintf(sz, sizeof sz, "%dx%d", w, h);
    snprintf(rate, sizeof rate, "%d", fps);
    snprintf(br, sizeof br, "%d", bitrate);
    char *argv[] = { "ffmpeg", "-hide_banner", "-loglevel", "error", "-y",
                     "-f", "rawvideo", "-pix_fmt", "bgr24", "-s", sz, "-r", rate, "-i", "-",
                     "-c:v", "mpeg4", "-b:v", br, "-pix_fmt", "yuv420p", path, NULL };
    int fds[2];
    int ok = pipe2(fds, O_CLOEXEC) == 0;
    if (ok) {
        posix_spawn_file_actions_t fa;
        posix_spawn_file_actions_init(&fa);
        posix_spawn_file_actions_adddup2(&fa, fds[0], 0);
        ok = posix_spawnp(&encoder, "ffmpeg", &fa, NULL, argv, environ) == 0;
        posix_spawn_file_actions_destroy(&fa);
        close(fds[0]);
        if (ok) pipe_fd = fds[1];
        else { close(fds[1]); encoder = 0; }
    }
    free(path);
    width = w;
    height = h;
    return ok ? 0 : -1;
}

/* One frame of width x height x 3 bytes (B, G, R, rows top-down). 0 = written. */
int hgbenc_video(const unsigned char *buf, int w, int h, int len, int frameIndex)
{
    if (pipe_fd < 0 || !buf || w != width || h != height) return -1;
    size_t left = (size_t)w * h * 3;
    while (left > 0) {
        ssize_t k = write(pipe_fd, buf, left);
        if (k < 0 && errno == EINTR) continue;
        if (k <= 0) return -1;
        buf += k;
        left -= k;
    }
    return 0;
}

/* ---- audio: no device here ---- */

int initAudioWork(void)
{
    return 0;
}

/* Called in a tight loop while recording: wait a little, as a device read would. */
void audioWork(void)
{
    usleep(10000);
}

void CloseWave(void)
{
}

int RecordWave(int id, int fsize, void *data, int *wr, int *rd)
{
    return 0;
}
