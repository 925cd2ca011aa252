/*
 * Stand-in for the Windows DLL entry points that Mono lacks on Linux.
 * Bound through <dllmap> entries in WinLucy.exe.config (and TalteVan.dll.config,
 * update.exe.config) to this one library, bin/libwinlucynative.so.
 *
 *   user32        FindWindow, GetForegroundWindow, SetForegroundWindow,
 *                 GetWindowThreadProcessId, mouse_event, LockSetForegroundWindow,
 *                 GetWindowLong, SetWindowLong (Mono answers GetWindowLong only).
 *                 Windows are the X11 windows of $DISPLAY (libX11, libXtst and
 *                 libXRes are loaded with dlopen, so no X development files are
 *                 needed; without them these calls answer 0).
 *   wininet       InternetGetConnectedState: true when a non-loopback network
 *                 interface is up and running with an address (getifaddrs).
 *   SeikaDevice   TouchMe / Luce braille display driver.
 *   HanSoneConnect HIMS Braille Sense / Braille Edge display driver.
 *   FREngine      GetEngineObject / DeinitializeEngine of the FineReader loader:
 *                 no licence here, so the engine is never handed out.
 *
 * The braille display is a device. It is "plugged in" by the environment:
 *   WINLUCY_BRAILLE_DISPLAY  none (default) | touchme | luce | sense | edge
 *                            touchme/luce answer the SeikaDevice driver,
 *                            sense/edge answer the HanSoneConnect driver.
 *   WINLUCY_BRAILLE_CELLS    number of cells (default touchme 40, luce 16,
 *                            sense 32, edge 40).
 *   WINLUCY_BRAILLE_OUT      file that records what the display shows: one line
 *                            per update, each cell as the Unicode braille
 *                            character U+2800+dots (dot n = bit n-1), UTF-8.
 *                            Default $TMPDIR/winlucy-braille.txt.
 *   WINLUCY_BRAILLE_IN       file of keys pressed on the display, one per line,
 *                            consumed (the file is taken away when read).
 *                            Default $TMPDIR/winlucy-braille-keys.txt.
 *                            "N"     key code N (Seika: the pKey value, e.g. 8 =
 *                                    ENTER on a TouchMe; HIMS: the key bits, each
 *                                    set bit is pressed then released, so 3 is
 *                                    the chord of dots 1+2)
 *                            "cr N"  cursor-routing key over cell N (1 = first)
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <ifaddrs.h>
#include <net/if.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/socket.h>
#include <unistd.h>

#define EXPORT __attribute__((visibility("default")))

typedef int BOOL;

/* ------------------------------------------------------------------ X11 */

typedef unsigned long XID;
typedef unsigned long Atom;
typedef void Display;

static struct {
    int tried, ok;
    Display *(*OpenDisplay)(const char *);
    int (*CloseDisplay)(Display *);
    XID (*DefaultRootWindow)(Display *);
    int (*QueryTree)(Display *, XID, XID *, XID *, XID **, unsigned int *);
    int (*Free)(void *);
    Atom (*InternAtom)(Display *, const char *, int);
    int (*GetWindowProperty)(Display *, XID, Atom, long, long, int, Atom,
                             Atom *, int *, unsigned long *, unsigned long *,
                             unsigned char **);
    int (*FetchName)(Display *, XID, char **);
    int (*GetInputFocus)(Display *, XID *, int *);
    int (*SetInputFocus)(Display *, XID, int, unsigned long);
    int (*RaiseWindow)(Display *, XID);
    int (*Sync)(Display *, int);
    int (*Flush)(Display *);
    int (*DefaultScreen)(Display *);
    int (*DisplayWidth)(Display *, int);
    int (*DisplayHeight)(Display *, int);
    void *(*SetErrorHandler)(void *);
    /* libXtst */
    int (*FakeMotion)(Display *, int, int, int, unsigned long);
    int (*FakeRelMotion)(Display *, int, int, unsigned long);
    int (*FakeButton)(Display *, unsigned int, int, unsigned long);
    /* libXRes: the pid of the client that owns a window */
    int (*ResQueryClientIds)(Display *, long, void *, long *, void **);
    int (*ResGetClientPid)(void *);
    void (*ResClientIdsDestroy)(long, void *);
} X;

static pthread_mutex_t x_lock = PTHREAD_MUTEX_INITIALIZER;

static int x_load(void)
{
    if (X.tried) return X.ok;
    X.tried = 1;
    void *h = dlopen("libX11.so.6", RTLD_LAZY | RTLD_GLOBAL);
    if (!h) return 0;
#define SYM(f, n) *(void **)(&X.f) = dlsym(h, n); if (!X.f) return 0
    SYM(OpenDisplay, "XOpenDisplay");
    SYM(CloseDisplay, "XCloseDisplay");
    SYM(DefaultRootWindow, "XDefaultRootWindow");
    SYM(QueryTree, "XQueryTree");
    SYM(Free, "XFree");
    SYM(InternAtom, "XInternAtom");
    SYM(GetWindowProperty, "XGetWindowProperty");
    SYM(FetchName, "XFetchName");
    SYM(GetInputFocus, "XGetInputFocus");
    SYM(SetInputFocus, "XSetInputFocus");
    SYM(RaiseWindow, "XRaiseWindow");
    SYM(Sync, "XSync");
    SYM(Flush, "XFlush");
    SYM(DefaultScreen, "XDefaultScreen");
    SYM(DisplayWidth, "XDisplayWidth");
    SYM(DisplayHeight, "XDisplayHeight");
    SYM(SetErrorHandler, "XSetErrorHandler");
#undef SYM
    void *t = dlopen("libXtst.so.6", RTLD_LAZY);
    if (t) {
        *(void **)(&X.FakeMotion) = dlsym(t, "XTestFakeMotionEvent");
        *(void **)(&X.FakeRelMotion) = dlsym(t, "XTestFakeRelativeMotionEvent");
        *(void **)(&X.FakeButton) = dlsym(t, "XTestFakeButtonEvent");
    }
    void *r = dlopen("libXRes.so.1", RTLD_LAZY);
    if (r) {
        *(void **)(&X.ResQueryClientIds) = dlsym(r, "XResQueryClientIds");
        *(void **)(&X.ResGetClientPid) = dlsym(r, "XResGetClientPid");
        *(void **)(&X.ResClientIdsDestroy) = dlsym(r, "XResClientIdsDestroy");
    }
    X.ok = 1;
    return 1;
}

static int x_ignore_error(Display *d, void *e) { (void)d; (void)e; return 0; }

/* Opens our own connection; X errors (a window that went away) are ignored
 * instead of ending the process. */
static Display *x_open(void **old_handler)
{
    pthread_mutex_lock(&x_lock);
    Display *d = NULL;
    if (x_load() && (d = X.OpenDisplay(NULL)) != NULL) {
        *old_handler = X.SetErrorHandler((void *)x_ignore_error);
        return d;
    }
    pthread_mutex_unlock(&x_lock);
    return NULL;
}

static void x_close(Display *d, void *old_handler)
{
    X.Sync(d, 0);
    X.SetErrorHandler(old_handler);
    X.CloseDisplay(d);
    pthread_mutex_unlock(&x_lock);
}

/* Reads a property; returns malloc'ed data (caller frees) or NULL. */
static unsigned char *x_prop(Display *d, XID w, const char *name, unsigned long *n)
{
    Atom type; int fmt; unsigned long after; unsigned char *data = NULL;
    *n = 0;
    if (X.GetWindowProperty(d, w, X.InternAtom(d, name, 0), 0, 1024, 0, 0 /* AnyPropertyType */,
                            &type, &fmt, n, &after, &data) != 0 || !data) return NULL;
    size_t unit = fmt == 32 ? sizeof(long) : fmt == 16 ? 2 : 1;
    unsigned char *copy = calloc(*n * unit + 1, 1);
    if (copy) memcpy(copy, data, *n * unit);
    X.Free(data);
    return copy;
}

static int x_title_is(Display *d, XID w, const char *title)
{
    unsigned long n; int same = 0;
    unsigned char *name = x_prop(d, w, "_NET_WM_NAME", &n);
    if (name) { same = strcmp((char *)name, title) == 0; free(name); return same; }
    char *old = NULL;
    if (X.FetchName(d, w, &old) && old) { same = strcmp(old, title) == 0; X.Free(old); }
    return same;
}

static int x_class_is(Display *d, XID w, const char *cls)
{
    unsigned long n; int same = 0;
    unsigned char *v = x_prop(d, w, "WM_CLASS", &n);   /* "name\0class\0" */
    if (v) {
        same = strcmp((char *)v, cls) == 0 ||
               (strlen((char *)v) + 1 < n && strcmp((char *)v + strlen((char *)v) + 1, cls) == 0);
        free(v);
    }
    return same;
}

/* Top-level windows: children of the root, and their children when a window
 * manager has put a frame around them. */
static XID x_find(Display *d, XID parent, const char *cls, const char *title, int depth)
{
    XID root, par, *kids = NULL, found = 0; unsigned int nk = 0;
    if (!X.QueryTree(d, parent, &root, &par, &kids, &nk)) return 0;
    for (unsigned int i = nk; i-- > 0 && !found;) {      /* topmost first */
        XID w = kids[i];
        if ((!title || x_title_is(d, w, title)) && (!cls || x_class_is(d, w, cls))) found = w;
        else if (depth > 1) found = x_find(d, w, cls, title, depth - 1);
    }
    if (kids) X.Free(kids);
    return found;
}

EXPORT void *FindWindow(const char *lpClassName, const char *lpWindowName)
{
    void *old; Display *d = x_open(&old);
    if (!d) return NULL;
    XID w = 0;
    if (lpClassName || lpWindowName)
        w = x_find(d, X.DefaultRootWindow(d), lpClassName, lpWindowName, 2);
    x_close(d, old);
    return (void *)w;
}
EXPORT void *FindWindowA(const char *c, const char *t) { return FindWindow(c, t); }

EXPORT void *GetForegroundWindow(void)
{
    void *old; Display *d = x_open(&old);
    if (!d) return NULL;
    XID w = 0; unsigned long n;
    unsigned char *v = x_prop(d, X.DefaultRootWindow(d), "_NET_ACTIVE_WINDOW", &n);
    if (v && n) w = *(unsigned long *)v;
    free(v);
    if (!w) {
        int revert; XID f = 0;
        X.GetInputFocus(d, &f, &revert);
        if (f > 1) w = f;              /* 0 = None, 1 = PointerRoot */
    }
    x_close(d, old);
    return (void *)w;
}

EXPORT BOOL SetForegroundWindow(void *hwnd)
{
    if (!hwnd) return 0;
    void *old; Display *d = x_open(&old);
    if (!d) return 0;
    X.RaiseWindow(d, (XID)hwnd);
    X.SetInputFocus(d, (XID)hwnd, 2 /* RevertToParent */, 0 /* CurrentTime */);
    x_close(d, old);
    return 1;
}

/* The pid of the X client that created the window (X-Resource extension), else
 * the _NET_WM_PID its top-level window carries. */
EXPORT unsigned int GetWindowThreadProcessId(void *hwnd, unsigned int *lpdwProcessId)
{
    unsigned int pid = 0;
    void *old; Display *d = hwnd ? x_open(&old) : NULL;
    if (d) {
        if (X.ResQueryClientIds && X.ResGetClientPid && X.ResClientIdsDestroy) {
            struct { XID client; unsigned int mask; } spec = {(XID)hwnd, 2 /* XRES_CLIENT_ID_PID_MASK */};
            long n = 0; void *ids = NULL;
            if (X.ResQueryClientIds(d, 1, &spec, &n, &ids) == 0 && ids) {
                struct idv { XID client; unsigned int mask; long length; void *value; } *v = ids;
                for (long i = 0; i < n && !pid; i++) {
                    int p = X.ResGetClientPid(&v[i]);
                    if (p > 0) pid = (unsigned int)p;
                }
                X.ResClientIdsDestroy(n, ids);
            }
        }
        XID w = (XID)hwnd;
        for (int up = 0; w && up < 8 && !pid; up++) {  /* the pid is on the top-level window */
            unsigned long n;
            unsigned char *v = x_prop(d, w, "_NET_WM_PID", &n);
            if (v && n) pid = (unsigned int)*(unsigned long *)v;
            free(v);
            XID root, par = 0, *kids = NULL; unsigned int nk;
            if (!X.QueryTree(d, w, &root, &par, &kids, &nk)) break;
            if (kids) X.Free(kids);
            w = par == root ? 0 : par;
        }
        x_close(d, old);
    }
    if (lpdwProcessId) *lpdwProcessId = pid;
    return pid;                                      /* main thread id = pid on Linux */
}

#define MOUSEEVENTF_MOVE 0x0001
#define MOUSEEVENTF_LEFTDOWN 0x0002
#define MOUSEEVENTF_LEFTUP 0x0004
#define MOUSEEVENTF_RIGHTDOWN 0x0008
#define MOUSEEVENTF_RIGHTUP 0x0010
#define MOUSEEVENTF_MIDDLEDOWN 0x0020
#define MOUSEEVENTF_MIDDLEUP 0x0040
#define MOUSEEVENTF_WHEEL 0x0800
#define MOUSEEVENTF_ABSOLUTE 0x8000

EXPORT void mouse_event(int dwFlags, int dx, int dy, int dwData, intptr_t dwExtraInfo)
{
    (void)dwExtraInfo;
    void *old; Display *d = x_open(&old);
    if (!d) return;
    if (X.FakeButton && X.FakeMotion && X.FakeRelMotion) {
        if (dwFlags & MOUSEEVENTF_MOVE) {
            if (dwFlags & MOUSEEVENTF_ABSOLUTE) {   /* 0..65535 across the screen */
                int s = X.DefaultScreen(d);
                X.FakeMotion(d, s, (int)((long)dx * X.DisplayWidth(d, s) / 65536),
                             (int)((long)dy * X.DisplayHeight(d, s) / 65536), 0);
            } else {
                X.FakeRelMotion(d, dx, dy, 0);
            }
        }
        static const struct { int flag; unsigned int button; int press; } b[] = {
            {MOUSEEVENTF_LEFTDOWN, 1, 1}, {MOUSEEVENTF_LEFTUP, 1, 0},
            {MOUSEEVENTF_RIGHTDOWN, 3, 1}, {MOUSEEVENTF_RIGHTUP, 3, 0},
            {MOUSEEVENTF_MIDDLEDOWN, 2, 1}, {MOUSEEVENTF_MIDDLEUP, 2, 0}};
        for (size_t i = 0; i < sizeof b / sizeof b[0]; i++)
            if (dwFlags & b[i].flag) X.FakeButton(d, b[i].button, b[i].press, 0);
        if (dwFlags & MOUSEEVENTF_WHEEL)             /* WHEEL_DELTA = 120 per notch */
            for (int k = 0; k < (abs(dwData) + 119) / 120; k++) {
                unsigned int btn = dwData > 0 ? 4 : 5;
                X.FakeButton(d, btn, 1, 0);
                X.FakeButton(d, btn, 0, 0);
            }
        X.Flush(d);
    }
    x_close(d, old);
}

EXPORT BOOL LockSetForegroundWindow(unsigned int uLockCode) { (void)uLockCode; return 1; }

/* GetWindowLong/SetWindowLong: Mono's WinForms keeps no Win32 styles, so the
 * values set are kept here per window and index and read back. */
static struct { void *hwnd; int index; int32_t value; } wl[256];
static int wl_count;
static pthread_mutex_t wl_lock = PTHREAD_MUTEX_INITIALIZER;

EXPORT int32_t GetWindowLong(void *hwnd, int nIndex)
{
    int32_t v = 0;
    pthread_mutex_lock(&wl_lock);
    for (int i = 0; i < wl_count; i++)
        if (wl[i].hwnd == hwnd && wl[i].index == nIndex) { v = wl[i].value; break; }
    pthread_mutex_unlock(&wl_lock);
    return v;
}

EXPORT int32_t SetWindowLong(void *hwnd, int nIndex, int32_t dwNewLong)
{
    int32_t prev = 0; int i;
    pthread_mutex_lock(&wl_lock);
    for (i = 0; i < wl_count; i++)
        if (wl[i].hwnd == hwnd && wl[i].index == nIndex) break;
    if (i == wl_count) {
        if (wl_count == (int)(sizeof wl / sizeof wl[0])) i = 0;  /* full: reuse oldest */
        else wl_count++;
        wl[i].hwnd = hwnd; wl[i].index = nIndex; wl[i].value = 0;
    }
    prev = wl[i].value;
    wl[i].value = dwNewLong;
    pthread_mutex_unlock(&wl_lock);
    return prev;
}
EXPORT int32_t GetWindowLongA(void *h, int i) { return GetWindowLong(h, i); }
EXPORT int32_t SetWindowLongA(void *h, int i, int32_t v) { return SetWindowLong(h, i, v); }

/* --------------------------------------------------------------- wininet */

#define INTERNET_CONNECTION_LAN 0x02

EXPORT BOOL InternetGetConnectedState(int *lpdwFlags, int dwReserved)
{
    (void)dwReserved;
    struct ifaddrs *all, *a;
    int up = 0;
    if (getifaddrs(&all) == 0) {
        for (a = all; a; a = a->ifa_next)
            if (a->ifa_addr && (a->ifa_addr->sa_family == AF_INET || a->ifa_addr->sa_family == AF_INET6) &&
                (a->ifa_flags & IFF_UP) && (a->ifa_flags & IFF_RUNNING) && !(a->ifa_flags & IFF_LOOPBACK))
                up = 1;
        freeifaddrs(all);
    }
    if (lpdwFlags) *lpdwFlags = up ? INTERNET_CONNECTION_LAN : 0;
    return up;
}

/* ------------------------------------------------------ braille display */

enum { DRV_NONE, DRV_SEIKA, DRV_HIMS };
static struct { int driver, cells, model; } dev;   /* model: HanSone Open() answer */
static int seika_open, hims_open;
static pthread_mutex_t br_lock = PTHREAD_MUTEX_INITIALIZER;

static void dev_read(void)
{
    const char *k = getenv("WINLUCY_BRAILLE_DISPLAY");
    dev.driver = DRV_NONE; dev.cells = 0; dev.model = 0;
    if (!k) return;
    if (!strcasecmp(k, "touchme")) { dev.driver = DRV_SEIKA; dev.cells = 40; }
    else if (!strcasecmp(k, "luce")) { dev.driver = DRV_SEIKA; dev.cells = 16; }
    else if (!strcasecmp(k, "sense")) { dev.driver = DRV_HIMS; dev.cells = 32; dev.model = 1; }
    else if (!strcasecmp(k, "edge")) { dev.driver = DRV_HIMS; dev.cells = 40; dev.model = 3; }
    const char *c = getenv("WINLUCY_BRAILLE_CELLS");
    if (dev.driver != DRV_NONE && c && atoi(c) > 0 && atoi(c) <= 160) dev.cells = atoi(c);
}

static void br_path(char *buf, size_t len, const char *env, const char *name)
{
    const char *p = getenv(env);
    if (p && *p) { snprintf(buf, len, "%s", p); return; }
    const char *t = getenv("TMPDIR");
    snprintf(buf, len, "%s/%s", t && *t ? t : "/tmp", name);
}

/* One line per update: the cells as U+2800 + dot pattern, UTF-8. */
static void br_show(const unsigned char *cells, int count)
{
    char path[4096], line[160 * 3 + 2];
    int n = 0;
    if (count > 160) count = 160;
    for (int i = 0; i < count; i++) {
        line[n++] = (char)0xE2;
        line[n++] = (char)(0xA0 | (cells[i] >> 6));
        line[n++] = (char)(0x80 | (cells[i] & 0x3F));
    }
    line[n++] = '\n';
    br_path(path, sizeof path, "WINLUCY_BRAILLE_OUT", "winlucy-braille.txt");
    int fd = open(path, O_WRONLY | O_CREAT | O_APPEND | O_CLOEXEC, 0644);
    if (fd >= 0) { if (write(fd, line, n) < 0) { /* nothing to do */ } close(fd); }
}

/* Key events waiting: {a, b} = Seika (key, routing) or HIMS (event, data). */
static struct { int a, b; } keyq[512];
static int kq_head, kq_tail;

static void kq_push(int a, int b)
{
    int next = (kq_tail + 1) % (int)(sizeof keyq / sizeof keyq[0]);
    if (next == kq_head) return;
    keyq[kq_tail].a = a; keyq[kq_tail].b = b; kq_tail = next;
}

/* Takes the input file away (rename, so a writer starts a new one) and queues its keys. */
static void kq_fill(void)
{
    char path[4096], taken[4200], line[256];
    br_path(path, sizeof path, "WINLUCY_BRAILLE_IN", "winlucy-braille-keys.txt");
    snprintf(taken, sizeof taken, "%s.taken.%d", path, (int)getpid());
    if (rename(path, taken) != 0) return;
    FILE *f = fopen(taken, "r");
    if (f) {
        while (fgets(line, sizeof line, f)) {
            char *s = line; int cr = 0;
            while (*s == ' ' || *s == '\t') s++;
            if (!strncasecmp(s, "cr", 2)) { cr = 1; s += 2; }
            char *end; long v = strtol(s, &end, 0);
            if (end == s) continue;
            if (dev.driver == DRV_SEIKA) {
                if (cr) kq_push(0, (int)v); else kq_push((int)v, 0);
            } else if (cr) {
                kq_push(0, (int)v - 1);            /* HIMS counts routing keys from 0 */
            } else {
                for (int bit = 0; bit < 31; bit++) if (v & (1L << bit)) kq_push(1, 1 << bit);
                for (int bit = 0; bit < 31; bit++) if (v & (1L << bit)) kq_push(2, 1 << bit);
            }
        }
        fclose(f);
    }
    unlink(taken);
}

static int kq_pop(int *a, int *b)
{
    if (kq_head == kq_tail) kq_fill();
    if (kq_head == kq_tail) return 0;
    *a = keyq[kq_head].a; *b = keyq[kq_head].b;
    kq_head = (kq_head + 1) % (int)(sizeof keyq / sizeof keyq[0]);
    return 1;
}

/* SeikaDevice.DLL (TouchMe, Luce) */

EXPORT BOOL BrailleOpen(int portType, int portNumber)
{
    (void)portType; (void)portNumber;
    pthread_mutex_lock(&br_lock);
    dev_read();
    seika_open = dev.driver == DRV_SEIKA;
    if (seika_open) { kq_head = kq_tail = 0; }
    pthread_mutex_unlock(&br_lock);
    return seika_open;
}

EXPORT BOOL BrailleOpen2(void *hwnd, int portType, int portNumber)
{
    (void)hwnd;
    return BrailleOpen(portType, portNumber);
}

EXPORT BOOL GetBrailleDisplayInfo(int *numberOfCells, int *numberOfButtons)
{
    if (!seika_open) return 0;
    if (numberOfCells) *numberOfCells = dev.cells;
    if (numberOfButtons) *numberOfButtons = 8;
    return 1;
}

EXPORT BOOL UpdateBrailleDisplay(const unsigned char *pMainCells, int mainCellsCount)
{
    if (!seika_open || !pMainCells) return 0;
    if (mainCellsCount > dev.cells) mainCellsCount = dev.cells;
    br_show(pMainCells, mainCellsCount);
    return 1;
}

EXPORT BOOL GetBrailleKey(int *pKey, int *routingKey)
{
    int a = 0, b = 0, got = 0;
    pthread_mutex_lock(&br_lock);
    if (seika_open) got = kq_pop(&a, &b);
    pthread_mutex_unlock(&br_lock);
    if (pKey) *pKey = a;
    if (routingKey) *routingKey = b;
    return got;
}

EXPORT BOOL BrailleClose(void)
{
    seika_open = 0;
    return 1;
}

/* HanSoneConnect.DLL (HIMS Braille Sense / Braille Edge). Open answers 0 when
 * no display, else the model (1, 2, 4 Braille Sense; 3 Braille Edge). */

EXPORT int Open(const char *port, void *hwnd, unsigned int windowMessageToUse)
{
    (void)port; (void)hwnd; (void)windowMessageToUse;
    pthread_mutex_lock(&br_lock);
    dev_read();
    hims_open = dev.driver == DRV_HIMS;
    if (hims_open) { kq_head = kq_tail = 0; }
    pthread_mutex_unlock(&br_lock);
    return hims_open ? dev.model : 0;
}

EXPORT BOOL SendData(const unsigned char *pMainCells)
{
    if (!hims_open || !pMainCells) return 0;
    br_show(pMainCells, dev.cells);
    return 1;
}

EXPORT int GetBSCellCount(void) { return hims_open ? dev.cells : 0; }
EXPORT int CellCount(void) { return hims_open ? dev.cells : 0; }

EXPORT BOOL Close(void)
{
    hims_open = 0;
    return 1;
}

EXPORT BOOL GetKeyData(int *wParam, int *lParam)
{
    int a = 0, b = 0, got = 0;
    pthread_mutex_lock(&br_lock);
    if (hims_open) got = kq_pop(&a, &b);
    pthread_mutex_unlock(&br_lock);
    if (wParam) *wParam = a;
    if (lParam) *lParam = b;
    return got;
}

/* ------------------------------------------------------------- FREngine */

#define E_FAIL ((int)0x80004005)

/* The engine object is only handed out against a licence; there is none. */
EXPORT int GetEngineObject(const char *devSN, const char *licPath, const char *licPassword, void **engine)
{
    (void)devSN; (void)licPath; (void)licPassword;
    if (engine) *engine = NULL;
    return E_FAIL;
}
EXPORT int GetEngineObjectA(const char *a, const char *b, const char *c, void **e) { return GetEngineObject(a, b, c, e); }

EXPORT int DeinitializeEngine(void) { return 0; }
