/* Stand-in for Windows' user32.dll, for the two calls that the client's API.vb declares
 * (ShowWindow Lib "User32", FlashWindow Lib "user32"). There is no Win32 window manager here,
 * so each call does nothing and returns success (nonzero), as the real calls do when they work.
 * Built into libuser32.so by stubs/Standins/Standins.vbproj; Mono finds it through the <dllmap>
 * entries in the client's App.config. */

int ShowWindow(void *hWnd, int nCmdShow)
{
    (void)hWnd;
    (void)nCmdShow;
    return 1;
}

int FlashWindow(int hwnd, int bInvert)
{
    (void)hwnd;
    (void)bInvert;
    return 1;
}
