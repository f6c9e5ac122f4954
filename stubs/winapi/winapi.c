/*
 * Stand-in for the Windows DLLs user32 and shell32 (the calls frmTemplateForm makes), for Mono on
 * Linux. Mono loads it in their place through the dllmap entries (os="!windows") in App.config.
 * The desktop is the X display's screen; there is no taskbar window and no app bar state.
 * Built by build.sh: gcc -shared -fPIC -o bin/libwinapi.so winapi.c -ldl
 */
#include <dlfcn.h>
#include <stdlib.h>

typedef struct { int left, top, right, bottom; } RECT;

#define DESKTOP_WINDOW 1

int GetDesktopWindow(void) { return DESKTOP_WINDOW; }

/* No taskbar ("Shell_traywnd") exists here: handle 0. */
int FindWindowA(const char *className, const char *windowName) { return 0; }

/* The desktop's rectangle is the X screen's size; any other handle is not a window. */
int GetWindowRect(int hWnd, RECT *rect)
{
    void *x11, *display;
    void *(*openDisplay)(const char *);
    int (*defaultScreen)(void *), (*width)(void *, int), (*height)(void *, int), (*closeDisplay)(void *);

    if (hWnd != DESKTOP_WINDOW || (x11 = dlopen("libX11.so.6", RTLD_LAZY)) == NULL)
        return 0;
    openDisplay = (void *(*)(const char *))dlsym(x11, "XOpenDisplay");
    defaultScreen = (int (*)(void *))dlsym(x11, "XDefaultScreen");
    width = (int (*)(void *, int))dlsym(x11, "XDisplayWidth");
    height = (int (*)(void *, int))dlsym(x11, "XDisplayHeight");
    closeDisplay = (int (*)(void *))dlsym(x11, "XCloseDisplay");
    if (!openDisplay || (display = openDisplay(getenv("DISPLAY"))) == NULL)
        return 0;
    rect->left = 0;
    rect->top = 0;
    rect->right = width(display, defaultScreen(display));
    rect->bottom = height(display, defaultScreen(display));
    closeDisplay(display);
    return 1;
}

/* ABM_GETSTATE and the rest: no auto-hide, no on-top flags. */
int SHAppBarMessage(int message, void *data) { return 0; }
