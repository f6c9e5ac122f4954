/*
 * Stand-in for the Windows DLLs user32, shell32 and gdi32 (the calls of frmTemplateForm and of the
 * C# library's Windows and NativeMethods classes), for Mono on Linux. Mono loads it in their place
 * through the dllmap entries (os="!windows") in 003_StockTicker/src/App.config and
 * 003_StockTicker/lib/StockTicker.Library.dll.config. The desktop is the X display's screen; there
 * is no taskbar window and no app bar state; regions are libgdiplus regions.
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

/*
 * ShowWindow: the window is one of Mono's own, so it is shown by Mono's window code, called back
 * through Mono's embedding API: Control.FromHandle(hWnd).Visible = (command != SW_HIDE), then
 * Refresh() so that it is painted at once.
 */
int ShowWindow(void *hWnd, int command)
{
    void *self = dlopen(NULL, RTLD_LAZY), *image, *control, *fromHandle, *setVisible, *refresh, *window;
    void *(*imageLoaded)(const char *), *(*classFromName)(void *, const char *, const char *);
    void *(*methodFromName)(void *, const char *, int), *(*invoke)(void *, void *, void **, void **);
    int visible = command != 0;
    void *args[1];

    imageLoaded = (void *(*)(const char *))dlsym(self, "mono_image_loaded");
    classFromName = (void *(*)(void *, const char *, const char *))dlsym(self, "mono_class_from_name");
    methodFromName = (void *(*)(void *, const char *, int))dlsym(self, "mono_class_get_method_from_name");
    invoke = (void *(*)(void *, void *, void **, void **))dlsym(self, "mono_runtime_invoke");
    if (!imageLoaded || !classFromName || !methodFromName || !invoke
        || (image = imageLoaded("System.Windows.Forms")) == NULL
        || (control = classFromName(image, "System.Windows.Forms", "Control")) == NULL
        || (fromHandle = methodFromName(control, "FromHandle", 1)) == NULL
        || (setVisible = methodFromName(control, "set_Visible", 1)) == NULL
        || (refresh = methodFromName(control, "Refresh", 0)) == NULL)
        return 0;
    args[0] = &hWnd;
    if ((window = invoke(fromHandle, NULL, args, NULL)) == NULL)
        return 0;
    args[0] = &visible;
    invoke(setVisible, window, args, NULL);
    invoke(refresh, window, NULL, NULL);
    return 1;
}

/*
 * CreateRoundRectRgn: Mono's Region.FromHrgn takes a libgdiplus region (GpRegion *) as the handle,
 * so the rounded rectangle is built as a libgdiplus path of four corner arcs and four edges.
 */
void *CreateRoundRectRgn(int left, int top, int right, int bottom, int widthEllipse, int heightEllipse)
{
    void *gdiplus = dlopen("libgdiplus.so.0", RTLD_LAZY), *path = NULL, *region = NULL;
    int (*createPath)(int, void **), (*addArc)(void *, float, float, float, float, float, float);
    int (*closeFigure)(void *), (*createRegion)(void *, void **), (*deletePath)(void *);
    float w = widthEllipse, h = heightEllipse, r = right, b = bottom;

    if (gdiplus == NULL)
        return NULL;
    createPath = (int (*)(int, void **))dlsym(gdiplus, "GdipCreatePath");
    addArc = (int (*)(void *, float, float, float, float, float, float))dlsym(gdiplus, "GdipAddPathArc");
    closeFigure = (int (*)(void *))dlsym(gdiplus, "GdipClosePathFigure");
    createRegion = (int (*)(void *, void **))dlsym(gdiplus, "GdipCreateRegionPath");
    deletePath = (int (*)(void *))dlsym(gdiplus, "GdipDeletePath");
    if (!createPath || !addArc || !closeFigure || !createRegion || !deletePath || createPath(0, &path) != 0)
        return NULL;
    addArc(path, left, top, w, h, 180, 90);
    addArc(path, r - w, top, w, h, 270, 90);
    addArc(path, r - w, b - h, w, h, 0, 90);
    addArc(path, left, b - h, w, h, 90, 90);
    closeFigure(path);
    createRegion(path, &region);
    deletePath(path);
    return region;
}

/*
 * DeleteObject: Mono's Region.FromHrgn keeps the libgdiplus region it is given as its own, and frees
 * it when the Region is disposed, so there is nothing left to free here.
 */
int DeleteObject(void *handle) { return handle != NULL; }
