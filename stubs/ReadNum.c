/* Stands in for ReadNum.dll: ManualFocus(), the "focus now" request of the camera's focus helper.
 * Hands on to nothing: the stand-in cameras have nothing to focus, so it reports success (a
 * Win32 BOOL, which is what the VB Boolean return reads). */
int ManualFocus(void)
{
    return 1;
}
