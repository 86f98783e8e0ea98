/* Stand-in for the Windows window system (user32.dll), as far as the plug-in 001 calls it.
 * GetForegroundWindow / SetForegroundWindow keep the handle last brought to the front;
 * GetAsyncKeyState reads the keyboard of the X display (libX11, loaded on the first call) for
 * the Shift, Ctrl and Alt keys and reports them up when there is no display. DestroyIcon frees
 * an icon handle from Bitmap.GetHicon, which under Mono is a libgdiplus image. */
#include <dlfcn.h>
#include <stdint.h>

static intptr_t foreground;

intptr_t GetForegroundWindow(void) { return foreground; }

int SetForegroundWindow(intptr_t hWnd)
{
    foreground = hWnd;
    return 1;
}

typedef void *(*open_display)(const char *);
typedef int (*query_keymap)(void *, char[32]);
typedef unsigned char (*keysym_to_keycode)(void *, unsigned long);

short GetAsyncKeyState(int vKey)
{
    static void *display;
    static query_keymap query;
    static keysym_to_keycode keycode;
    unsigned long left, right;
    char keys[32];

    switch (vKey) {
    case 0x10: left = 0xffe1; right = 0xffe2; break; /* VK_SHIFT: Shift_L, Shift_R */
    case 0x11: left = 0xffe3; right = 0xffe4; break; /* VK_CONTROL: Control_L, Control_R */
    case 0x12: left = 0xffe9; right = 0xffea; break; /* VK_MENU: Alt_L, Alt_R */
    default: return 0;
    }
    if (!display) {
        void *x11 = dlopen("libX11.so.6", RTLD_NOW);
        open_display open = x11 ? (open_display)dlsym(x11, "XOpenDisplay") : 0;
        query = x11 ? (query_keymap)dlsym(x11, "XQueryKeymap") : 0;
        keycode = x11 ? (keysym_to_keycode)dlsym(x11, "XKeysymToKeycode") : 0;
        if (!open || !query || !keycode || !(display = open(0)))
            return 0;
    }
    query(display, keys);
    for (int i = 0; i < 2; i++) {
        unsigned char k = keycode(display, i ? right : left);
        if (k && (keys[k / 8] & (1 << (k % 8))))
            return (short)0x8000;
    }
    return 0;
}

typedef int (*dispose_image)(void *);

int DestroyIcon(void *hIcon)
{
    static dispose_image dispose;

    if (!dispose) {
        void *gdiplus = dlopen("libgdiplus.so.0", RTLD_NOW);
        dispose = gdiplus ? (dispose_image)dlsym(gdiplus, "GdipDisposeImage") : 0;
    }
    return hIcon && dispose && dispose(hIcon) == 0;
}
