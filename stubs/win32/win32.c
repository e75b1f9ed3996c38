/*
 * Stand-in for the Windows user32.dll and kernel32.dll entry points that ssMulti calls, so that
 * its forms run under Mono on an X display. Under Mono's WinForms a window handle is an X window
 * id. The Makefile builds it as libuser32.so and links libUser32.so and libKernel32.so to it.
 */
#include <X11/Xlib.h>
#include <X11/extensions/XInput2.h>
#include <dlfcn.h>
#include <poll.h>
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>

#define WH_MOUSE_LL 14
#define HC_ACTION 0
#define WM_MOUSEMOVE 0x200
#define WM_LBUTTONDOWN 0x201
#define WM_RBUTTONDOWN 0x204
#define WM_MBUTTONDOWN 0x207
#define WM_MOUSEWHEEL 0x20A
#define WHEEL_DELTA 120

typedef struct { int left, top, right, bottom; } RECT;
typedef struct { int x, y; unsigned int mouseData, flags, time; uintptr_t dwExtraInfo; } MSLLHOOKSTRUCT;
typedef intptr_t (*HOOKPROC)(int code, intptr_t wParam, intptr_t lParam);

struct hook { HOOKPROC proc; volatile int stop; };

static Display *dpy;
static int failed;
static int (*old_handler)(Display *, XErrorEvent *);

static int ignore_error(Display *d, XErrorEvent *e) { (void)d; (void)e; failed = 1; return 0; }

/* Opens the shared connection and catches X errors until done() is called, as a bad handle
 * makes the Windows call fail instead of ending the program. */
static Display *begin(void)
{
    if (!dpy) dpy = XOpenDisplay(NULL);
    failed = 0;
    if (dpy) old_handler = XSetErrorHandler(ignore_error);
    return dpy;
}

static int done(void)
{
    XSync(dpy, False);
    XSetErrorHandler(old_handler);
    return !failed;
}

intptr_t SetParent(intptr_t child, intptr_t parent)
{
    Window root, old = 0, *kids = NULL;
    unsigned int n;
    if (!begin()) return 0;
    if (XQueryTree(dpy, child, &root, &old, &kids, &n) && kids) XFree(kids);
    XReparentWindow(dpy, child, parent, 0, 0);
    return done() ? (intptr_t)old : 0;
}

int GetWindowRect(intptr_t hwnd, RECT *r)
{
    XWindowAttributes a;
    Window child;
    int x = 0, y = 0;
    if (!begin()) return 0;
    if (XGetWindowAttributes(dpy, hwnd, &a)) {
        XTranslateCoordinates(dpy, hwnd, a.root, 0, 0, &x, &y, &child);
        r->left = x; r->top = y; r->right = x + a.width; r->bottom = y + a.height;
    }
    return done();
}

intptr_t GetModuleHandle(const char *name)
{
    (void)name;
    return (intptr_t)dlopen(NULL, RTLD_LAZY);
}

static int pointer(Display *d, MSLLHOOKSTRUCT *s)
{
    Window root, child;
    int wx, wy;
    unsigned int keys;
    return XQueryPointer(d, DefaultRootWindow(d), &root, &child, &s->x, &s->y, &wx, &wy, &keys);
}

static void call(struct hook *hk, intptr_t msg, MSLLHOOKSTRUCT *s)
{
    if (!hk->stop) hk->proc(HC_ACTION, msg, (intptr_t)s);
}

/* Turns raw button events on the root window into low-level mouse hook calls, and a pointer
 * position that changed since the last look (moved by a device or warped) into WM_MOUSEMOVE. */
static void *hook_thread(void *arg)
{
    struct hook *hk = arg;
    Display *d = XOpenDisplay(NULL);
    int opcode, ev, err, major = 2, minor = 0;
    if (d && XQueryExtension(d, "XInputExtension", &opcode, &ev, &err)
        && XIQueryVersion(d, &major, &minor) == Success) {
        unsigned char bits[XIMaskLen(XI_LASTEVENT)] = { 0 };
        XIEventMask mask = { XIAllMasterDevices, sizeof bits, bits };
        XISetMask(bits, XI_RawButtonPress);
        XISetMask(bits, XI_RawButtonRelease);
        XISelectEvents(d, DefaultRootWindow(d), &mask, 1);
        XFlush(d);
        struct pollfd p = { ConnectionNumber(d), POLLIN, 0 };
        MSLLHOOKSTRUCT last = { 0 }, now = { 0 };
        pointer(d, &last);
        while (!hk->stop) {
            if (!XPending(d)) {
                poll(&p, 1, 50);
                if (pointer(d, &now) && (now.x != last.x || now.y != last.y)) call(hk, WM_MOUSEMOVE, &now);
                last = now;
                continue;
            }
            XEvent e;
            XNextEvent(d, &e);
            XGenericEventCookie *c = &e.xcookie;
            if (c->type != GenericEvent || c->extension != opcode || !XGetEventData(d, c)) continue;
            int up = c->evtype == XI_RawButtonRelease, button = ((XIRawEvent *)c->data)->detail;
            MSLLHOOKSTRUCT s = { 0 };
            s.time = (unsigned int)((XIRawEvent *)c->data)->time;
            XFreeEventData(d, c);
            intptr_t msg = 0;
            if (button == 1) msg = WM_LBUTTONDOWN + up;
            else if (button == 3) msg = WM_RBUTTONDOWN + up;
            else if (button == 2) msg = WM_MBUTTONDOWN + up;
            else if ((button == 4 || button == 5) && !up) {
                msg = WM_MOUSEWHEEL;
                s.mouseData = (unsigned int)(unsigned short)(button == 4 ? WHEEL_DELTA : -WHEEL_DELTA) << 16;
            }
            if (msg && pointer(d, &s)) call(hk, msg, &s);
        }
    }
    if (d) XCloseDisplay(d);
    free(hk);
    return NULL;
}

intptr_t SetWindowsHookEx(int id, HOOKPROC proc, intptr_t hmod, int threadId)
{
    pthread_t t;
    (void)hmod; (void)threadId;
    if (id != WH_MOUSE_LL) return 0;
    struct hook *hk = calloc(1, sizeof *hk);
    hk->proc = proc;
    if (pthread_create(&t, NULL, hook_thread, hk)) { free(hk); return 0; }
    pthread_detach(t);
    return (intptr_t)hk;
}

intptr_t CallNextHookEx(intptr_t hhk, int code, intptr_t wParam, intptr_t lParam)
{
    (void)hhk; (void)code; (void)wParam; (void)lParam;
    return 0;
}

/* The thread ends by itself within 0.1 s; it is not joined, as Unhook may run while a hook call
 * waits for the thread that unhooks. */
int UnhookWindowsHookEx(intptr_t hhk)
{
    ((struct hook *)hhk)->stop = 1;
    return 1;
}
