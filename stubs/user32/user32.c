/*
 * Stand-in for the Windows user32.dll functions that the main program calls through P/Invoke
 * (BaseTextBox.vb: SendMessage, PostMessageA, FindWindowA, GetScrollPos, SetScrollPos,
 * GetScrollInfo; KeyStates.vb: GetKeyState). Under Mono, MDIIxrario.exe.config maps user32.dll
 * to this library; the project build compiles it into the output folder.
 * FindWindowA looks for the window title on the X display (in any case, as Windows does); as in Mono, the handle of a form is
 * the child of its titled window. A message to a window found so (the 3D viewer) is posted
 * to it through the X server in the form Mono's Windows Forms read as a posted message. Messages
 * to the program's own windows are accepted and have nothing to report, every scroll bar stands
 * at position 0 with nothing scrolled, and no key is held down. Painting and scrolling stay with
 * Mono's own Windows Forms.
 */
#include <stdint.h>
#include <string.h>
#include <strings.h>
#include <X11/Xlib.h>

typedef struct {
    uint32_t cbSize, fMask;
    int32_t nMin, nMax;
    uint32_t nPage;
    int32_t nPos, nTrackPos;
} SCROLLINFO;

static Window found;

static int ignoreError(Display *d, XErrorEvent *e) { return 0; }

static Window search(Display *d, Window w, const char *name)
{
    Window root, parent, *kids, hit = 0;
    unsigned int n, i;
    char *title = 0;
    if (!XQueryTree(d, w, &root, &parent, &kids, &n)) return 0;
    if (XFetchName(d, w, &title) && strcasecmp(title, name) == 0 && n) hit = kids[0];
    for (i = 0; !hit && i < n; i++) hit = search(d, kids[i], name);
    if (title) XFree(title);
    if (kids) XFree(kids);
    return hit;
}

static void post(void *hWnd, uintptr_t msg, uintptr_t wParam, uintptr_t lParam)
{
    Display *d;
    if (!found || (Window)hWnd != found || !(d = XOpenDisplay(0))) return;
    int (*old)(Display *, XErrorEvent *) = XSetErrorHandler(ignoreError);
    XEvent e = {0};
    e.xclient.type = ClientMessage;
    e.xclient.window = found;
    e.xclient.format = 32;
    e.xclient.message_type = XInternAtom(d, "_SWF_PostMessageAtom", False);
    e.xclient.data.l[0] = found;
    e.xclient.data.l[1] = msg;
    e.xclient.data.l[2] = wParam;
    e.xclient.data.l[3] = lParam;
    XSendEvent(d, found, False, 0, &e);
    XSync(d, False);
    XSetErrorHandler(old);
    XCloseDisplay(d);
}

int32_t SendMessage(void *hWnd, int32_t msg, int32_t wParam, void *lParam)
{
    post(hWnd, (uint32_t)msg, (uintptr_t)(intptr_t)wParam, (uintptr_t)lParam);
    return 0;
}

int32_t PostMessageA(void *hWnd, uint32_t msg, uint32_t wParam, uint32_t lParam)
{
    post(hWnd, msg, wParam, lParam);
    return 1;
}

void *FindWindowA(const char *className, const char *windowName)
{
    Display *d;
    found = 0;
    if (!windowName || !(d = XOpenDisplay(0))) return 0;
    int (*old)(Display *, XErrorEvent *) = XSetErrorHandler(ignoreError);
    found = search(d, DefaultRootWindow(d), windowName);
    XSync(d, False);
    XSetErrorHandler(old);
    XCloseDisplay(d);
    return (void *)found;
}

uint32_t GetScrollPos(void *hWnd, int32_t bar) { return 0; }

int32_t SetScrollPos(void *hWnd, int32_t bar, int32_t pos, int32_t redraw) { return 0; }

int32_t GetScrollInfo(void *hWnd, int32_t bar, SCROLLINFO *si)
{
    si->nMin = si->nMax = 0;
    si->nPage = 0;
    si->nPos = si->nTrackPos = 0;
    return 1;
}

int32_t GetKeyState(int32_t virtKey) { return 0; }
