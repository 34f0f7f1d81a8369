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

intptr_t FindWindow(const char *className, const char *windowName) {
    Display *d; Window w; XErrorHandler old;
    (void)className;
    if (!windowName || !(d = XOpenDisplay(NULL))) return 0;
    pthread_mutex_lock(&lock);
    old = XSetErrorHandler(ignore_x_error);
    w = find_named(d, DefaultRootWindow(d), windowName, 0);
    XSync(d, False);
    XSetErrorHandler(old);
    pthread_mutex_unlock(&lock);
    XCloseDisplay(d);
    return (intptr_t)w;
}

int ShowWindow(intptr_t hwnd, int cmd) {
    Display *d; XErrorHandler old; XWindowAttributes attrs; int ok;
    if (!hwnd || !(d = XOpenDisplay(NULL))) return FALSE;
    pthread_mutex_lock(&lock);
    old = XSetErrorHandler(ignore_x_error);
    ok = XGetWindowAttributes(d, (Window)hwnd, &attrs) != 0;
    if (ok && cmd == SW_MINIMIZE) ok = XIconifyWindow(d, (Window)hwnd, DefaultScreen(d)) != 0;
    XFlush(d);
    XSync(d, False);
    XSetErrorHandler(old);
    pthread_mutex_unlock(&lock);
    XCloseDisplay(d);
    return ok;
}

/* Hardware button hotkeys: a table of registrations; one per modifiers+key combination. */
static struct { intptr_t hwnd; int id, modifiers, key; } hotkeys[32];
static int nhotkeys;

static void drop_hotkey(int modifiers, int key) {
    int i;
    for (i = 0; i < nhotkeys; i++)
        if (hotkeys[i].modifiers == modifiers && hotkeys[i].key == key) hotkeys[i--] = hotkeys[--nhotkeys];
}

int UnregisterFunc1(int modifiers, int key) {
    pthread_mutex_lock(&lock); drop_hotkey(modifiers, key); pthread_mutex_unlock(&lock);
    return TRUE;
}

int RegisterHotKey(intptr_t hwnd, int id, int modifiers, int key) {
    int ok = FALSE;
    pthread_mutex_lock(&lock);
    drop_hotkey(modifiers, key);
    if (nhotkeys < (int)(sizeof hotkeys / sizeof hotkeys[0])) {
        hotkeys[nhotkeys].hwnd = hwnd; hotkeys[nhotkeys].id = id;
        hotkeys[nhotkeys].modifiers = modifiers; hotkeys[nhotkeys++].key = key; ok = TRUE;
    }
    pthread_mutex_unlock(&lock);
    return ok;
}

/* Local heap: the clipboard frees what it is given with free(). */
void *LocalAlloc(unsigned int flags, unsigned int bytes) {
    if (bytes == 0) bytes = 1;
    return (flags & LMEM_ZEROINIT) ? calloc(1, bytes) : malloc(bytes);
}

/* Clipboard held in the process. It is open to one thread at a time (that thread may open it
 * again); while open, that thread may empty it and set and get data. Set takes ownership of the
 * handle, freeing the one it replaces. */
static struct { int format; void *data; } clips[16];
static int nclips, clip_open;
static pthread_t clip_owner;

static int is_open_here(void) { return clip_open && pthread_equal(clip_owner, pthread_self()); }
static int find_clip(int format) {
    int i;
    for (i = 0; i < nclips; i++) if (clips[i].format == format) return i;
    return -1;
}

intptr_t OpenClipboard(intptr_t hwnd) {
    int ok;
    (void)hwnd;
    pthread_mutex_lock(&lock);
    if ((ok = !clip_open || is_open_here())) { clip_open = TRUE; clip_owner = pthread_self(); }
    pthread_mutex_unlock(&lock);
    return ok;
}

intptr_t CloseClipboard(void) {
    int ok;
    pthread_mutex_lock(&lock);
    if ((ok = is_open_here())) clip_open = FALSE;
    pthread_mutex_unlock(&lock);
    return ok;
}

int EmptyClipboard(void) {
    int ok;
    pthread_mutex_lock(&lock);
    if ((ok = is_open_here())) { while (nclips > 0) free(clips[--nclips].data); }
    pthread_mutex_unlock(&lock);
    return ok;
}

intptr_t SetClipboardData(int format, intptr_t handle) {
    int i; intptr_t result = 0;
    pthread_mutex_lock(&lock);
    if (handle && is_open_here()) {
        if ((i = find_clip(format)) < 0 && nclips < (int)(sizeof clips / sizeof clips[0])) {
            i = nclips++; clips[i].format = format; clips[i].data = NULL;
        }
        if (i >= 0) {
            if (clips[i].data != (void *)handle) free(clips[i].data);
            clips[i].data = (void *)handle; result = handle;
        }
    }
    pthread_mutex_unlock(&lock);
    return result;
}

intptr_t GetClipboardData(int format) {
    int i; intptr_t result = 0;
    pthread_mutex_lock(&lock);
    if (is_open_here() && (i = find_clip(format)) >= 0) result = (intptr_t)clips[i].data;
    pthread_mutex_unlock(&lock);
    return result;
}

int IsClipboardFormatAvailable(int format) {
    int ok;
    pthread_mutex_lock(&lock); ok = find_clip(format) >= 0; pthread_mutex_unlock(&lock);
    return ok;
}
