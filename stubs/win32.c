/*
 * Stand-in for the Win32 user32/shcore functions this program calls,
 * implemented over X11 (Xlib + X-Resource) so the program runs under Mono
 * on Linux. It is not Windows.
 *
 * Build (the same file serves as both libraries):
 *   gcc -shared -fPIC -O2 -o libuser32.so stubs/win32.c -lX11 -lXRes -lpthread
 *   cp libuser32.so libshcore.so
 *
 * HWND values are X window ids. All Xlib calls go through one Display
 * connection of this library, guarded by one mutex. Registered hot keys are
 * grabbed on the root window; a background thread turns their KeyPress
 * events into the ClientMessage that Mono's Windows Forms reads as a posted
 * WM_HOTKEY message.
 */
#include <X11/Xlib.h>
#include <X11/Xatom.h>
#include <X11/Xutil.h>
#include <X11/keysym.h>
#include <X11/extensions/XRes.h>
#include <poll.h>
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <sys/types.h>

typedef struct { int left, top, right, bottom; } RECT;
typedef struct { int x, y; } POINT;

#define WM_HOTKEY 0x312
#define HOTKEY_MODS (ShiftMask | ControlMask | Mod1Mask | Mod4Mask)
#define MAX_HOTKEYS 64

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Display *dpy;
static XErrorHandler prev_handler;
static __thread int forwarding;

/* ---- display and error handling ---------------------------------------- */

/* Errors on our display (mostly BadWindow for windows that went away) are
 * ignored; errors for any other connection go to the handler we replaced. */
static int on_error(Display *d, XErrorEvent *e)
{
    int r = 0;
    if (d == dpy || !prev_handler || forwarding)
        return 0;
    forwarding = 1;
    r = prev_handler(d, e);
    forwarding = 0;
    return r;
}

/* Lock and return the display, opening it on first use; NULL if no X. */
static Display *xlock(void)
{
    XErrorHandler cur;
    pthread_mutex_lock(&lock);
    if (!dpy)
        dpy = XOpenDisplay(NULL);
    if (!dpy) {
        pthread_mutex_unlock(&lock);
        return NULL;
    }
    /* Put our handler back if someone (e.g. Mono's own X code) replaced it. */
    cur = XSetErrorHandler(on_error);
    if (cur != on_error)
        prev_handler = cur;
    return dpy;
}

static void xunlock(void)
{
    pthread_mutex_unlock(&lock);
}

static Window W(void *h) { return (Window)(uintptr_t)h; }

/* Read a 32-bit property as an array of longs; caller XFree()s. */
static unsigned long get_longs(Window w, Atom prop, long **out)
{
    Atom type;
    int format;
    unsigned long n = 0, after;
    unsigned char *data = NULL;
    *out = NULL;
    if (XGetWindowProperty(dpy, w, prop, 0, 64, False, AnyPropertyType, &type,
                           &format, &n, &after, &data) != Success || !data)
        return 0;
    if (format != 32) {
        XFree(data);
        return 0;
    }
    *out = (long *)data;
    return n;
}

static int has_atom(long *list, unsigned long n, Atom a)
{
    for (unsigned long i = 0; i < n; i++)
        if ((Atom)list[i] == a)
            return 1;
    return 0;
}

/* ---- virtual-key codes ------------------------------------------------- */

/* Keysyms for a Windows virtual-key code (US layout); returns how many. */
static int vk_keysyms(unsigned vk, KeySym ks[2])
{
    static const KeySym oem1[] = { XK_semicolon, XK_equal, XK_comma, XK_minus,
                                   XK_period, XK_slash, XK_grave };   /* 0xBA.. */
    static const KeySym oem2[] = { XK_bracketleft, XK_backslash,
                                   XK_bracketright, XK_apostrophe };  /* 0xDB.. */
    ks[1] = NoSymbol;
    if (vk >= 'A' && vk <= 'Z') ks[0] = XK_a + (vk - 'A');
    else if (vk >= '0' && vk <= '9') ks[0] = XK_0 + (vk - '0');
    else if (vk >= 0x70 && vk <= 0x87) ks[0] = XK_F1 + (vk - 0x70);
    else if (vk >= 0x60 && vk <= 0x69) ks[0] = XK_KP_0 + (vk - 0x60);
    else if (vk >= 0xBA && vk <= 0xC0) ks[0] = oem1[vk - 0xBA];
    else if (vk >= 0xDB && vk <= 0xDE) ks[0] = oem2[vk - 0xDB];
    else switch (vk) {
    case 0x08: ks[0] = XK_BackSpace; break;
    case 0x09: ks[0] = XK_Tab; break;
    case 0x0D: ks[0] = XK_Return; break;
    case 0x10: ks[0] = XK_Shift_L; ks[1] = XK_Shift_R; return 2;
    case 0x11: ks[0] = XK_Control_L; ks[1] = XK_Control_R; return 2;
    case 0x12: ks[0] = XK_Alt_L; ks[1] = XK_Alt_R; return 2;
    case 0x13: ks[0] = XK_Pause; break;
    case 0x14: ks[0] = XK_Caps_Lock; break;
    case 0x1B: ks[0] = XK_Escape; break;
    case 0x20: ks[0] = XK_space; break;
    case 0x21: ks[0] = XK_Prior; break;
    case 0x22: ks[0] = XK_Next; break;
    case 0x23: ks[0] = XK_End; break;
    case 0x24: ks[0] = XK_Home; break;
    case 0x25: ks[0] = XK_Left; break;
    case 0x26: ks[0] = XK_Up; break;
    case 0x27: ks[0] = XK_Right; break;
    case 0x28: ks[0] = XK_Down; break;
    case 0x2C: ks[0] = XK_Print; break;
    case 0x2D: ks[0] = XK_Insert; break;
    case 0x2E: ks[0] = XK_Delete; break;
    case 0x5B: ks[0] = XK_Super_L; break;
    case 0x5C: ks[0] = XK_Super_R; break;
    case 0x5D: ks[0] = XK_Menu; break;
    case 0x6A: ks[0] = XK_KP_Multiply; break;
    case 0x6B: ks[0] = XK_KP_Add; break;
    case 0x6C: ks[0] = XK_KP_Separator; break;
    case 0x6D: ks[0] = XK_KP_Subtract; break;
    case 0x6E: ks[0] = XK_KP_Decimal; break;
    case 0x6F: ks[0] = XK_KP_Divide; break;
    case 0x90: ks[0] = XK_Num_Lock; break;
    case 0x91: ks[0] = XK_Scroll_Lock; break;
    case 0xA0: ks[0] = XK_Shift_L; break;
    case 0xA1: ks[0] = XK_Shift_R; break;
    case 0xA2: ks[0] = XK_Control_L; break;
    case 0xA3: ks[0] = XK_Control_R; break;
    case 0xA4: ks[0] = XK_Alt_L; break;
    case 0xA5: ks[0] = XK_Alt_R; break;
    default: return 0;
    }
    return 1;
}

/* ---- windows ----------------------------------------------------------- */

int EnumWindows(int (*proc)(void *hwnd, int lParam), int lParam)
{
    Window root, parent, *kids = NULL, *copy = NULL;
    unsigned int n = 0;
    Display *d = xlock();
    if (!d)
        return 0;
    if (XQueryTree(d, DefaultRootWindow(d), &root, &parent, &kids, &n) && n) {
        copy = malloc(n * sizeof(Window));
        if (copy)
            memcpy(copy, kids, n * sizeof(Window));
    }
    if (kids)
        XFree(kids);
    xunlock();
    if (!copy)
        return n == 0;
    /* XQueryTree lists bottom to top; Windows enumerates top first.
     * The callback runs unlocked since it calls back into this library. */
    for (unsigned int i = n; i-- > 0;)
        if (!proc((void *)(uintptr_t)copy[i], lParam))
            break;
    free(copy);
    return 1;
}

void *GetForegroundWindow(void)
{
    Window focus, root, parent, child, *kids;
    unsigned int n, mask;
    int revert, rx, ry, wx, wy;
    void *result = NULL;
    Display *d = xlock();
    if (!d)
        return NULL;
    root = DefaultRootWindow(d);
    XGetInputFocus(d, &focus, &revert);
    if (focus == None || focus == PointerRoot || focus == root) {
        if (XQueryPointer(d, root, &parent, &child, &rx, &ry, &wx, &wy, &mask))
            result = (void *)(uintptr_t)child;
    } else {
        /* climb to the child of the root */
        Window w = focus;
        while (XQueryTree(d, w, &root, &parent, &kids, &n)) {
            if (kids)
                XFree(kids);
            if (parent == root || parent == None) {
                result = (void *)(uintptr_t)w;
                break;
            }
            w = parent;
        }
    }
    xunlock();
    return result;
}

uint32_t GetWindowThreadProcessId(void *hWnd, int *lpdwProcessId)
{
    XResClientIdSpec spec;
    XResClientIdValue *ids = NULL;
    XWindowAttributes wa;
    long count = 0;
    int ev, er;
    pid_t pid = 0;
    Display *d = xlock();
    if (d && XResQueryExtension(d, &ev, &er) && XGetWindowAttributes(d, W(hWnd), &wa)) {
        spec.client = W(hWnd);
        spec.mask = XRES_CLIENT_ID_PID_MASK;
        if (XResQueryClientIds(d, 1, &spec, &count, &ids) == Success) {
            for (long i = 0; i < count && pid <= 0; i++)
                pid = XResGetClientPid(&ids[i]);
            XResClientIdsDestroy(count, ids);
        }
    }
    if (d)
        xunlock();
    if (pid < 0)
        pid = 0;
    if (lpdwProcessId)
        *lpdwProcessId = (int)pid;
    return (uint32_t)pid;
}

int GetClassName(void *hWnd, char *lpClassName, int nMaxCount)
{
    XClassHint hint = { NULL, NULL };
    int len = 0;
    Display *d;
    if (!lpClassName || nMaxCount <= 0)
        return 0;
    lpClassName[0] = 0;
    if (!(d = xlock()))
        return 0;
    if (XGetClassHint(d, W(hWnd), &hint) && hint.res_class) {
        len = (int)strlen(hint.res_class);
        if (len > nMaxCount - 1) {
            len = nMaxCount - 1;
            /* do not cut a UTF-8 sequence in half */
            while (len > 0 && ((unsigned char)hint.res_class[len] & 0xC0) == 0x80)
                len--;
        }
        memcpy(lpClassName, hint.res_class, len);
        lpClassName[len] = 0;
    }
    if (hint.res_name)
        XFree(hint.res_name);
    if (hint.res_class)
        XFree(hint.res_class);
    xunlock();
    return len;
}
int GetClassNameA(void *hWnd, char *lpClassName, int nMaxCount)
    __attribute__((alias("GetClassName")));

int GetWindowRect(void *hWnd, RECT *r)
{
    XWindowAttributes wa;
    Window child;
    int x, y, ok = 0;
    Display *d = xlock();
    if (!d)
        return 0;
    if (r && XGetWindowAttributes(d, W(hWnd), &wa) &&
        XTranslateCoordinates(d, W(hWnd), wa.root, 0, 0, &x, &y, &child)) {
        /* (x, y) is the inside corner; the rectangle includes the border */
        r->left = x - wa.border_width;
        r->top = y - wa.border_width;
        r->right = x + wa.width + wa.border_width;
        r->bottom = y + wa.height + wa.border_width;
        ok = 1;
    }
    xunlock();
    return ok;
}

/* The size given is the outer one, border included, as GetWindowRect reports it. */
int MoveWindow(void *hWnd, int x, int y, int nWidth, int nHeight, int bRepaint)
{
    XWindowAttributes a;
    int border = 0;
    Display *d = xlock();
    (void)bRepaint;
    if (!d)
        return 0;
    if (XGetWindowAttributes(d, W(hWnd), &a))
        border = a.border_width;
    nWidth -= 2 * border;
    nHeight -= 2 * border;
    XMoveResizeWindow(d, W(hWnd), x, y, nWidth < 1 ? 1 : nWidth,
                      nHeight < 1 ? 1 : nHeight);
    XFlush(d);
    xunlock();
    return 1;
}

int IsIconic(void *hWnd)
{
    long *v;
    unsigned long n;
    int iconic = 0;
    Display *d = xlock();
    if (!d)
        return 0;
    n = get_longs(W(hWnd), XInternAtom(d, "WM_STATE", False), &v);
    if (n >= 1 && v[0] == IconicState)
        iconic = 1;
    if (v)
        XFree(v);
    if (!iconic) {
        n = get_longs(W(hWnd), XInternAtom(d, "_NET_WM_STATE", False), &v);
        iconic = has_atom(v, n, XInternAtom(d, "_NET_WM_STATE_HIDDEN", False));
        if (v)
            XFree(v);
    }
    xunlock();
    return iconic;
}

int IsZoomed(void *hWnd)
{
    long *v;
    unsigned long n;
    int zoomed;
    Display *d = xlock();
    if (!d)
        return 0;
    n = get_longs(W(hWnd), XInternAtom(d, "_NET_WM_STATE", False), &v);
    zoomed = has_atom(v, n, XInternAtom(d, "_NET_WM_STATE_MAXIMIZED_VERT", False)) &&
             has_atom(v, n, XInternAtom(d, "_NET_WM_STATE_MAXIMIZED_HORZ", False));
    if (v)
        XFree(v);
    xunlock();
    return zoomed;
}

int ShowWindow(void *hWnd, int nCmdShow)
{
    XWindowAttributes wa;
    int was_visible = 0;
    Display *d = xlock();
    if (!d)
        return 0;
    if (XGetWindowAttributes(d, W(hWnd), &wa))
        was_visible = wa.map_state == IsViewable;
    switch (nCmdShow) {
    case 0:                         /* SW_HIDE */
        XUnmapWindow(d, W(hWnd));
        break;
    case 2: case 6: case 7: case 11: /* minimize: ask the window manager */
        XIconifyWindow(d, W(hWnd), DefaultScreen(d));
        break;
    default:                        /* SW_SHOWNORMAL, SW_SHOW, SW_RESTORE, ... */
        XMapRaised(d, W(hWnd));
        break;
    }
    XFlush(d);
    xunlock();
    return was_visible;
}

/* ---- monitors and DPI -------------------------------------------------- */

void *MonitorFromWindow(void *hwnd, int64_t dwFlags)
{
    (void)hwnd; (void)dwFlags;
    return (void *)1;               /* one X screen, one monitor */
}

void *MonitorFromPoint(POINT pt, int64_t dwFlags)
{
    (void)pt; (void)dwFlags;
    return (void *)1;
}

int SetProcessDpiAwareness(int value)
{
    (void)value;
    return 0;                       /* S_OK */
}

int GetDpiForMonitor(void *hmonitor, int dpiType, uint32_t *dpiX, uint32_t *dpiY)
{
    int s, wmm, hmm, w, h;
    Display *d = xlock();
    (void)hmonitor; (void)dpiType;
    if (!d)
        return 1;
    s = DefaultScreen(d);
    w = DisplayWidth(d, s);
    h = DisplayHeight(d, s);
    wmm = DisplayWidthMM(d, s);
    hmm = DisplayHeightMM(d, s);
    xunlock();
    if (wmm <= 0 || hmm <= 0 || !dpiX || !dpiY)
        return 1;
    *dpiX = (uint32_t)(w * 25.4 / wmm + 0.5);
    *dpiY = (uint32_t)(h * 25.4 / hmm + 0.5);
    return 0;
}

/* ---- keyboard and mouse state ------------------------------------------ */

short GetAsyncKeyState(int vKey)
{
    char keys[32];
    KeySym ks[2];
    Window r, c;
    int rx, ry, wx, wy, n, down = 0;
    unsigned int mask;
    Display *d;
    if (vKey <= 0 || vKey > 0xFF || !(d = xlock()))
        return 0;
    if (vKey == 1 || vKey == 2 || vKey == 4) {
        unsigned int want = vKey == 1 ? Button1Mask : vKey == 2 ? Button3Mask : Button2Mask;
        if (XQueryPointer(d, DefaultRootWindow(d), &r, &c, &rx, &ry, &wx, &wy, &mask))
            down = (mask & want) != 0;
    } else if ((n = vk_keysyms((unsigned)vKey, ks)) > 0) {
        XQueryKeymap(d, keys);
        for (int i = 0; i < n && !down; i++) {
            KeyCode kc = XKeysymToKeycode(d, ks[i]);
            down = kc && (keys[kc >> 3] & (1 << (kc & 7)));
        }
    }
    xunlock();
    return down ? (short)0x8000 : 0;
}

/* ---- hot keys ---------------------------------------------------------- */

struct hotkey {
    Window hwnd;
    int id;
    unsigned vk, winmods;           /* as registered (for WM_HOTKEY lParam) */
    KeyCode keycode;
    unsigned int xmods;
};
static struct hotkey hotkeys[MAX_HOTKEYS];
static int nhotkeys;
static int grab_failed;
static XErrorHandler grab_prev;
static pthread_t hotkey_thread;
static int thread_started;

/* Lock and NumLock must not stop a hot key, so every combination is grabbed. */
static const unsigned int lock_variants[] = { 0, LockMask, Mod2Mask, LockMask | Mod2Mask };

static int on_grab_error(Display *d, XErrorEvent *e)
{
    if (d != dpy)
        return grab_prev ? grab_prev(d, e) : 0;
    if (e->error_code == BadAccess)
        grab_failed = 1;
    return 0;
}

static void ungrab(KeyCode kc, unsigned int mods)
{
    Window root = DefaultRootWindow(dpy);
    for (int i = 0; i < 4; i++)
        XUngrabKey(dpy, kc, mods | lock_variants[i], root);
}

static void post_hotkey(struct hotkey *h)
{
    XEvent ev;
    if (!h->hwnd)
        return;
    memset(&ev, 0, sizeof ev);
    ev.xclient.type = ClientMessage;
    ev.xclient.window = h->hwnd;
    ev.xclient.message_type = XInternAtom(dpy, "_SWF_PostMessageAtom", False);
    ev.xclient.format = 32;
    ev.xclient.data.l[0] = (long)h->hwnd;
    ev.xclient.data.l[1] = WM_HOTKEY;
    ev.xclient.data.l[2] = h->id;
    ev.xclient.data.l[3] = (long)((h->vk << 16) | (h->winmods & 0xFFFF));
    XSendEvent(dpy, h->hwnd, False, NoEventMask, &ev);
    XFlush(dpy);
}

static void *hotkey_loop(void *arg)
{
    struct pollfd pfd;
    (void)arg;
    pfd.fd = ConnectionNumber(dpy);
    pfd.events = POLLIN;
    for (;;) {
        /* Other threads may read our events into the queue during their own
         * calls, so the queue is checked after every short wait. */
        poll(&pfd, 1, 50);
        if (!xlock())
            continue;
        while (XPending(dpy)) {
            XEvent ev;
            XNextEvent(dpy, &ev);
            if (ev.type == MappingNotify) {
                XRefreshKeyboardMapping(&ev.xmapping);
                continue;
            }
            if (ev.type != KeyPress)
                continue;
            for (int i = 0; i < nhotkeys; i++)
                if (hotkeys[i].keycode == ev.xkey.keycode &&
                    hotkeys[i].xmods == (ev.xkey.state & HOTKEY_MODS))
                    post_hotkey(&hotkeys[i]);
        }
        xunlock();
    }
    return NULL;
}

int RegisterHotKey(void *hWnd, int id, uint32_t fsModifiers, uint32_t vk)
{
    KeySym ks[2];
    KeyCode kc;
    unsigned int xmods = 0;
    Window root;
    int ok = 0;
    Display *d;

    if (!vk_keysyms(vk, ks) || !(d = xlock()))
        return 0;
    if (fsModifiers & 1) xmods |= Mod1Mask;    /* MOD_ALT */
    if (fsModifiers & 2) xmods |= ControlMask; /* MOD_CONTROL */
    if (fsModifiers & 4) xmods |= ShiftMask;   /* MOD_SHIFT */
    if (fsModifiers & 8) xmods |= Mod4Mask;    /* MOD_WIN */
    kc = XKeysymToKeycode(d, ks[0]);
    if (!kc || nhotkeys >= MAX_HOTKEYS)
        goto out;
    for (int i = 0; i < nhotkeys; i++)
        if ((hotkeys[i].hwnd == W(hWnd) && hotkeys[i].id == id) ||
            (hotkeys[i].keycode == kc && hotkeys[i].xmods == xmods))
            goto out;                           /* already registered */

    root = DefaultRootWindow(d);
    XSync(d, False);                            /* flush older errors first */
    grab_failed = 0;
    grab_prev = XSetErrorHandler(on_grab_error);
    for (int i = 0; i < 4; i++)
        XGrabKey(d, kc, xmods | lock_variants[i], root, False,
                 GrabModeAsync, GrabModeAsync);
    XSync(d, False);
    XSetErrorHandler(grab_prev);
    if (grab_failed) {                          /* another client owns it */
        ungrab(kc, xmods);
        XSync(d, False);
        goto out;
    }

    hotkeys[nhotkeys].hwnd = W(hWnd);
    hotkeys[nhotkeys].id = id;
    hotkeys[nhotkeys].vk = vk & 0xFFFF;
    hotkeys[nhotkeys].winmods = fsModifiers & 0xF;
    hotkeys[nhotkeys].keycode = kc;
    hotkeys[nhotkeys].xmods = xmods;
    nhotkeys++;
    if (!thread_started &&
        pthread_create(&hotkey_thread, NULL, hotkey_loop, NULL) == 0) {
        pthread_detach(hotkey_thread);
        thread_started = 1;
    }
    ok = 1;
out:
    xunlock();
    return ok;
}

int UnregisterHotKey(void *hWnd, int id)
{
    int found = 0;
    Display *d = xlock();
    if (!d)
        return 0;
    for (int i = 0; i < nhotkeys; i++) {
        if (hotkeys[i].hwnd == W(hWnd) && hotkeys[i].id == id) {
            ungrab(hotkeys[i].keycode, hotkeys[i].xmods);
            XFlush(d);
            hotkeys[i] = hotkeys[--nhotkeys];
            found = 1;
            break;
        }
    }
    xunlock();
    return found;
}
