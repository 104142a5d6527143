/* Stand-in for scancap2.dll: the list of document cameras (a device).
 * Camera i of this list is camera id i of KHCAPDLLscan.
 * Environment read: SCAN_CAMERAS = number of cameras (default 2; 0 = no camera).
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

int CAMAPI_CameraCount(void)
{
    const char *s = getenv("SCAN_CAMERAS");
    return s && *s ? atoi(s) : 2;
}

/* Writes "USB Camera <i+1>" NUL-terminated (the rest of the buffer zeroed). */
int CAMAPI_CameraName(int i, char *name, int size)
{
    if (size <= 0)
        return -1;
    memset(name, 0, size);
    if (i < 0 || i >= CAMAPI_CameraCount())
        return -1;
    snprintf(name, size, "USB Camera %d", i + 1);
    return 0;
}
