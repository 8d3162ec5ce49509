/* Stand-in for Windows' user32.dll, built into libuser32.so beside valviTro.exe, which Mono loads
 * for frmMainSnap's Declare ... Lib "user32". Only the three calls that are made, over X11. */
#include <X11/Xlib.h>
#include <X11/keysym.h>

static Display *display(void)
{
    static Display *dpy;
    if (!dpy)
        dpy = XOpenDisplay(NULL);
    return dpy;
}

static int is_down(const char keys[32], KeySym sym)
{
    KeyCode code = XKeysymToKeycode(display(), sym);
    return code && (keys[code / 8] & (1 << (code % 8)));
}

/* Bit 0x8000 while the key is down: VK_SHIFT (16), VK_CONTROL (17) and the letters 'A' to 'Z'. */
int GetAsyncKeyState(int vkey)
{
    char keys[32];
    int down = 0;
    if (!display())
        return 0;
    XQueryKeymap(display(), keys);
    if (vkey == 16)
        down = is_down(keys, XK_Shift_L) || is_down(keys, XK_Shift_R);
    else if (vkey == 17)
        down = is_down(keys, XK_Control_L) || is_down(keys, XK_Control_R);
    else if (vkey >= 'A' && vkey <= 'Z')
        down = is_down(keys, XK_a + (vkey - 'A'));
    return down ? 0x8000 : 0;
}

/* The window that has the X input focus. */
long GetForegroundWindow(void)
{
    Window focus = 0;
    int revert;
    if (display())
        XGetInputFocus(display(), &focus, &revert);
    return (long)focus;
}

/* Raises the window; 0 (None) and 1 (PointerRoot) are not windows. */
int BringWindowToTop(long window)
{
    if (!display() || window == 0 || window == 1)
        return 0;
    XRaiseWindow(display(), (Window)window);
    XFlush(display());
    return 1;
}
