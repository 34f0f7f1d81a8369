/* Stand-in for coredll, the Windows CE system library, with only the functions TalmeZo
 * P/Invokes, so the program runs under Mono on Linux. Mono loads it as libcoredll.so beside
 * TalmeZo.exe; built by  gcc -shared -fPIC -O2 -o libcoredll.so stubs/coredll.c -lX11
 * Windows are X11 windows on $DISPLAY; the clipboard, hotkeys and input panel live in the process.
 * Return widths follow the VB declarations: "As IntPtr" gives intptr_t, Boolean/Integer give int. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <pthread.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>

#define TRUE 1
#define FALSE 0
#define SW_MINIMIZE 6
#define LMEM_ZEROINIT 0x40

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
#define LOCK() pthread_mutex_lock(&lock)
#define UNLOCK() pthread_mutex_unlock(&lock)

/* Soft input panel: a desktop has none, so only its state is remembered. */
static int sip_state;
int SipShowIM(int flag) { sip_state = flag; return TRUE; }

/* Windows. Each call opens its own connection to the display; X errors (a window going away
 * while the tree is walked) are ignored for the call, then the caller's handler is put back. */
static int ignore_x_error(Display *d, XErrorEvent *e) { (void)d; (void)e; return 0; }

static int has_name(Display *d, Window w, const char *name) {
    XTextProperty wm_name; char **list = NULL; int count = 0, same = 0;
    unsigned char *net_name = NULL; Atom type; int format; unsigned long n, left;
    if (XGetWMName(d, w, &wm_name) && wm_name.value) {   /* as stored, or converted to UTF-8 */
        same = wm_name.format == 8 && strcmp((char *)wm_name.value, name) == 0;
        if (!same && Xutf8TextPropertyToTextList(d, &wm_name, &list, &count) >= Success && count > 0)
            same = strcmp(list[0], name) == 0;
        if (list) XFreeStringList(list);
        XFree(wm_name.value);
    }
    if (!same && XGetWindowProperty(d, w, XInternAtom(d, "_NET_WM_NAME", False), 0, 1024, False,
            XInternAtom(d, "UTF8_STRING", False), &type, &format, &n, &left, &net_name) == Success
            && net_name) { same = format == 8 && strcmp((char *)net_name, name) == 0; XFree(net_name); }
    return same;
}

/* Top-level windows are children of the root, or of a window manager's frame under it. */
static Window find_named(Display *d, Window w, const char *name, int depth) {
    Window root, parent, *kids = NULL, found = 0; unsigned int n = 0, i;
    if (depth > 0 && has_name(d, w, name)) return w;
    if (depth < 3 && XQueryTree(d, w, &root, &parent, &kids, &n)) {
        for (i = 0; i < n && !found; i++) found = find_named(d, kids[i], name, depth + 1);
        if (kids) XFree(kids);
    }
    return found;
}

static XErrorHandler x_begin(void) { LOCK(); return XSetErrorHandler(ignore_x_error); }
static void x_end(Display *d, XErrorHandler old) {
    XSync(d, False); XSetErrorHandler(old); UNLOCK(); XCloseDisplay(d);
}

intptr_t FindWindow(const char *className, const char *windowName) {   /* by name only */
    Display *d; XErrorHandler old; Window w;
    (void)className;
    if (!windowName || !(d = XOpenDisplay(NULL))) return 0;
    old = x_begin(); w = find_named(d, DefaultRootWindow(d), windowName, 0); x_end(d, old);
    return (intptr_t)w;
}

int ShowWindow(intptr_t hwnd, int cmd) {   /* TRUE when the window exists; SW_MINIMIZE iconifies */
    Display *d; XErrorHandler old; XWindowAttributes attrs; int ok;
    if (!hwnd || !(d = XOpenDisplay(NULL))) return FALSE;
    old = x_begin();
    ok = XGetWindowAttributes(d, (Window)hwnd, &attrs) != 0;
    if (ok && cmd == SW_MINIMIZE) ok = XIconifyWindow(d, (Window)hwnd, DefaultScreen(d)) != 0;
    XFlush(d); x_end(d, old);
    return ok;
}

/* Hardware button hotkeys: a table of registrations, one per modifiers+key combination. */
static struct { intptr_t hwnd; int id, modifiers, key; } hotkeys[32];
static int nhotkeys;

static void drop_hotkey(int modifiers, int key) {
    int i;
    for (i = 0; i < nhotkeys; i++)
        if (hotkeys[i].modifiers == modifiers && hotkeys[i].key == key) hotkeys[i--] = hotkeys[--nhotkeys];
}

int UnregisterFunc1(int modifiers, int key) {
    LOCK(); drop_hotkey(modifiers, key); UNLOCK();
    return TRUE;
}

int RegisterHotKey(intptr_t hwnd, int id, int modifiers, int key) {
    int ok;
    LOCK();
    drop_hotkey(modifiers, key);
    if ((ok = nhotkeys < (int)(sizeof hotkeys / sizeof hotkeys[0]))) {
        hotkeys[nhotkeys].hwnd = hwnd; hotkeys[nhotkeys].id = id;
        hotkeys[nhotkeys].modifiers = modifiers; hotkeys[nhotkeys++].key = key;
    }
    UNLOCK();
    return ok;
}

/* Local heap: the clipboard frees the blocks it is given with free(). */
void *LocalAlloc(unsigned int flags, unsigned int bytes) {
    if (bytes == 0) bytes = 1;
    return (flags & LMEM_ZEROINIT) ? calloc(1, bytes) : malloc(bytes);
}

/* Clipboard held in the process. One thread at a time has it open (and may open it again);
 * only that thread may empty it and set or get data. Set takes ownership of the handle,
 * freeing the one it replaces; Empty frees them all. */
static struct { int format; void *data; } clips[16];
static int nclips, clip_open;
static pthread_t clip_owner;

static int open_here(void) { return clip_open && pthread_equal(clip_owner, pthread_self()); }
static int find_clip(int format) {
    int i;
    for (i = 0; i < nclips; i++) if (clips[i].format == format) return i;
    return -1;
}

intptr_t OpenClipboard(intptr_t hwnd) {
    int ok;
    (void)hwnd;
    LOCK();
    if ((ok = !clip_open || open_here())) { clip_open = TRUE; clip_owner = pthread_self(); }
    UNLOCK();
    return ok;
}

intptr_t CloseClipboard(void) {
    int ok;
    LOCK(); if ((ok = open_here())) clip_open = FALSE; UNLOCK();
    return ok;
}

int EmptyClipboard(void) {
    int ok;
    LOCK(); if ((ok = open_here())) while (nclips > 0) free(clips[--nclips].data); UNLOCK();
    return ok;
}

intptr_t SetClipboardData(int format, intptr_t handle) {
    int i; intptr_t result = 0;
    LOCK();
    if (handle && open_here()) {
        if ((i = find_clip(format)) < 0 && nclips < (int)(sizeof clips / sizeof clips[0])) {
            i = nclips++; clips[i].format = format; clips[i].data = NULL;
        }
        if (i >= 0) {
            if (clips[i].data != (void *)handle) free(clips[i].data);
            clips[i].data = (void *)handle; result = handle;
        }
    }
    UNLOCK();
    return result;
}

intptr_t GetClipboardData(int format) {
    int i; intptr_t result = 0;
    LOCK(); if (open_here() && (i = find_clip(format)) >= 0) result = (intptr_t)clips[i].data; UNLOCK();
    return result;
}

int IsClipboardFormatAvailable(int format) {
    int ok;
    LOCK(); ok = find_clip(format) >= 0; UNLOCK();
    return ok;
}
