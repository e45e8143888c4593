/* Stand-in for the user32 window functions the files declare (TipTap's popup, main window and
 * single-instance hand-over, 011's editor, file explorer and click bot), acting on this machine's X11 windows: the window handles of Mono's
 * Windows Forms are X11 window ids. Called functions only. Built by the build with gcc into
 * libuser32.so, which Mono loads for "user32"/"user32.dll". */
#include <stddef.h>
#include <unistd.h>
#include <sys/syscall.h>

typedef unsigned long XID;
typedef XID Window;
typedef XID Atom;
typedef struct _XDisplay Display;
typedef struct { int x, y, width, height, border_width, depth; void *visual; Window root; int c_class,
  bit_gravity, win_gravity, backing_store; unsigned long backing_planes, backing_pixel; int save_under;
  XID colormap; int map_installed, map_state; long all_event_masks, your_event_mask, do_not_propagate_mask;
  int override_redirect; void *screen; } XWindowAttributes;
typedef struct { int x, y, width, height, border_width; Window sibling; int stack_mode; } XWindowChanges;

extern Display *XOpenDisplay(const char *);
extern int XGetInputFocus(Display *, Window *, int *);
extern int XSetInputFocus(Display *, Window, int, unsigned long);
extern int XRaiseWindow(Display *, Window);
extern int XLowerWindow(Display *, Window);
extern int XMapRaised(Display *, Window);
extern int XUnmapWindow(Display *, Window);
extern int XIconifyWindow(Display *, Window, int);
extern int XDefaultScreen(Display *);
extern int XMoveResizeWindow(Display *, Window, int, int, unsigned int, unsigned int);
extern int XMoveWindow(Display *, Window, int, int);
extern int XResizeWindow(Display *, Window, unsigned int, unsigned int);
extern int XGetWindowAttributes(Display *, Window, XWindowAttributes *);
extern Atom XInternAtom(Display *, const char *, int);
extern int XGetWindowProperty(Display *, Window, Atom, long, long, int, Atom, Atom *, int *,
  unsigned long *, unsigned long *, unsigned char **);
extern int XFree(void *);
extern int XFlush(Display *);
extern int XSync(Display *, int);
extern void *XSetErrorHandler(void *);
extern int XQueryTree(Display *, Window, Window *, Window *, Window **, unsigned int *);
typedef struct { char *res_name; char *res_class; } XClassHint;
extern int XGetClassHint(Display *, Window, XClassHint *);
extern int XGetTransientForHint(Display *, Window, Window *);
extern Window XDefaultRootWindow(Display *);

static Display *dpy;
static int x_error;
static int on_error(Display *d, void *e) { (void)d; (void)e; x_error = 1; return 0; }

static Display *display(void) {
  if (!dpy) { dpy = XOpenDisplay(NULL); if (dpy) XSetErrorHandler((void *)on_error); }
  return dpy;
}

/* 0 when the window does not exist (like the real functions fail for an invalid handle). */
static int valid(Window w) {
  XWindowAttributes a;
  if (!w || !display()) return 0;
  x_error = 0;
  if (!XGetWindowAttributes(dpy, w, &a)) return 0;
  XSync(dpy, 0);
  return !x_error;
}

static long cardinal(Window w, const char *name) {
  Atom type; int format; unsigned long n, after; unsigned char *data = NULL; long value = -1;
  if (XGetWindowProperty(dpy, w, XInternAtom(dpy, name, 0), 0, 1, 0, 0, &type, &format, &n, &after, &data) == 0 && data) {
    if (n > 0) value = *(long *)data;
    XFree(data);
  }
  return value;
}

void *GetForegroundWindow(void) {
  Window w = 0; int revert;
  if (!display()) return NULL;
  XGetInputFocus(dpy, &w, &revert);
  return (void *)(w > 1 ? w : 0);   /* None and PointerRoot are no window */
}

int GetWindowThreadProcessId(void *hwnd, int *pid) {
  long owner;
  if (!valid((Window)hwnd)) return 0;
  owner = cardinal((Window)hwnd, "_NET_WM_PID");
  if (pid) *pid = owner > 0 ? (int)owner : (int)getpid();
  /* A window of another process: its process id stands for its thread. */
  return owner > 0 && owner != getpid() ? (int)owner : (int)syscall(SYS_gettid);
}

int AttachThreadInput(int idAttach, int idAttachTo, int fAttach) {
  (void)idAttach; (void)idAttachTo; (void)fAttach;
  return 1;   /* one X input queue serves all threads */
}

int SetForegroundWindow(void *hwnd) {
  Window w = (Window)hwnd;
  if (!valid(w)) return 0;
  XMapRaised(dpy, w);
  XSetInputFocus(dpy, w, 2 /* RevertToParent */, 0);
  XFlush(dpy);
  return 1;
}

int IsIconic(void *hwnd) {
  Window w = (Window)hwnd;
  if (!valid(w)) return 0;
  return cardinal(w, "WM_STATE") == 3 /* IconicState */;
}

int OpenIcon(void *hwnd) {
  Window w = (Window)hwnd;
  if (!valid(w)) return 0;
  XMapRaised(dpy, w);
  XFlush(dpy);
  return 1;
}

int ShowWindow(void *hwnd, int cmd) {
  Window w = (Window)hwnd; XWindowAttributes a; int was;
  if (!valid(w)) return 0;
  XGetWindowAttributes(dpy, w, &a);
  was = a.map_state == 2 /* IsViewable */;
  switch (cmd) {
    case 0: XUnmapWindow(dpy, w); break;                                            /* SW_HIDE */
    case 2: case 6: case 7: case 11: XIconifyWindow(dpy, w, XDefaultScreen(dpy)); break; /* minimize */
    default: XMapRaised(dpy, w); break;                                             /* show, restore */
  }
  XFlush(dpy);
  return was;
}

int SetWindowPos(void *hwnd, void *after, int x, int y, int cx, int cy, int flags) {
  Window w = (Window)hwnd; long a = (long)after;
  if (!valid(w)) return 0;
  if (!(flags & 0x2) && !(flags & 0x1)) XMoveResizeWindow(dpy, w, x, y, cx, cy);
  else if (!(flags & 0x2)) XMoveWindow(dpy, w, x, y);
  else if (!(flags & 0x1)) XResizeWindow(dpy, w, cx, cy);
  if (!(flags & 0x4)) { if (a == 1) XLowerWindow(dpy, w); else XRaiseWindow(dpy, w); }  /* HWND_BOTTOM / top */
  if (flags & 0x40) XMapRaised(dpy, w);                                                  /* SWP_SHOWWINDOW */
  if (flags & 0x80) XUnmapWindow(dpy, w);                                                /* SWP_HIDEWINDOW */
  XFlush(dpy);
  return 1;
}

/* No window procedure handles messages on X11: a message a window does not process gives 0 (a POINT*
 * in lParam stays as it is). */
long SendMessage(void *hwnd, unsigned int msg, void *wParam, void *lParam) {
  (void)hwnd; (void)msg; (void)wParam; (void)lParam;
  return 0;
}
long SendMessageA(void *hwnd, unsigned int msg, void *wParam, void *lParam) { return SendMessage(hwnd, msg, wParam, lParam); }
long SendMessageW(void *hwnd, unsigned int msg, void *wParam, void *lParam) { return SendMessage(hwnd, msg, wParam, lParam); }

typedef int (*EnumProc)(void *hwnd, void *lParam);

/* Depth first over the descendants; 0 from the callback stops the walk. */
static int enum_children(Window w, EnumProc proc, void *lParam) {
  Window root, parent, *children = NULL; unsigned int n = 0, i; int go = 1;
  if (!XQueryTree(dpy, w, &root, &parent, &children, &n)) return 1;
  for (i = 0; i < n && go; i++) {
    go = proc((void *)children[i], lParam) != 0;
    if (go) go = enum_children(children[i], proc, lParam);
  }
  if (children) XFree(children);
  return go;
}

int EnumChildWindows(void *parent, EnumProc proc, void *lParam) {
  if (!proc || !valid((Window)parent)) return 0;
  enum_children((Window)parent, proc, lParam);
  return 1;
}

/* The window's class (WM_CLASS res_class) into buf, cut to cch - 1 characters; its length, 0 if none. */
static unsigned int window_class(void *hwnd, char *out, unsigned int cch) {
  XClassHint hint = { NULL, NULL }; unsigned int n = 0;
  if (!out || cch == 0 || !valid((Window)hwnd)) return 0;
  if (XGetClassHint(dpy, (Window)hwnd, &hint) && hint.res_class) {
    while (hint.res_class[n] && n < cch - 1) { out[n] = hint.res_class[n]; n++; }
  }
  out[n] = 0;
  if (hint.res_name) XFree(hint.res_name);
  if (hint.res_class) XFree(hint.res_class);
  return n;
}

unsigned int RealGetWindowClass(void *hwnd, char *buf, unsigned int cch) { return window_class(hwnd, buf, cch); }
unsigned int RealGetWindowClassA(void *hwnd, char *buf, unsigned int cch) { return window_class(hwnd, buf, cch); }
unsigned int RealGetWindowClassW(void *hwnd, unsigned short *buf, unsigned int cch) {
  char tmp[256]; unsigned int n, i;
  if (!buf || cch == 0) return 0;
  n = window_class(hwnd, tmp, cch < sizeof tmp ? cch : sizeof tmp);
  for (i = 0; i < n; i++) buf[i] = (unsigned char)tmp[i];
  buf[n] = 0;
  return n;
}

void *GetDesktopWindow(void) {
  if (!display()) return NULL;
  return (void *)XDefaultRootWindow(dpy);
}

/* 5 GW_CHILD: the topmost child; 2 GW_HWNDNEXT: the sibling below; 3 GW_HWNDPREV: the one above;
 * 4 GW_OWNER: WM_TRANSIENT_FOR. X lists children bottom to top. 0 when there is none. */
void *GetWindow(void *hwnd, int cmd) {
  Window w = (Window)hwnd, root, parent, *children = NULL, found = 0, owner = 0; unsigned int n = 0, i;
  if (!valid(w)) return NULL;
  if (cmd == 4) return XGetTransientForHint(dpy, w, &owner) ? (void *)owner : NULL;
  if (cmd == 5) {
    if (XQueryTree(dpy, w, &root, &parent, &children, &n) && n > 0) found = children[n - 1];
  } else if (cmd == 2 || cmd == 3) {
    if (XQueryTree(dpy, w, &root, &parent, &children, &n)) { if (children) XFree(children); children = NULL; }
    if (parent && XQueryTree(dpy, parent, &root, &parent, &children, &n))
      for (i = 0; i < n; i++)
        if (children[i] == w) { if (cmd == 2 && i > 0) found = children[i - 1]; if (cmd == 3 && i + 1 < n) found = children[i + 1]; break; }
  }
  if (children) XFree(children);
  return (void *)found;
}

/* The window's title: _NET_WM_NAME (UTF-8), else WM_NAME; NULL when it has none. Free with XFree. */
static char *window_title(Window w) {
  Atom type; int format; unsigned long n, after; unsigned char *data = NULL;
  if (XGetWindowProperty(dpy, w, XInternAtom(dpy, "_NET_WM_NAME", 0), 0, 1024, 0, 0, &type, &format, &n, &after, &data) == 0 && data && n > 0)
    return (char *)data;
  if (data) XFree(data);
  data = NULL;
  if (XGetWindowProperty(dpy, w, XInternAtom(dpy, "WM_NAME", 0), 0, 1024, 0, 0, &type, &format, &n, &after, &data) == 0 && data && n > 0)
    return (char *)data;
  if (data) XFree(data);
  return NULL;
}

int GetWindowTextLength(void *hwnd) {
  char *t; int n = 0;
  if (!valid((Window)hwnd)) return 0;
  t = window_title((Window)hwnd);
  if (t) { while (t[n]) n++; XFree(t); }
  return n;
}
int GetWindowTextLengthA(void *hwnd) { return GetWindowTextLength(hwnd); }
int GetWindowTextLengthW(void *hwnd) { return GetWindowTextLength(hwnd); }

int GetWindowText(void *hwnd, char *buf, int cch) {
  char *t; int n = 0;
  if (!buf || cch <= 0) return 0;
  buf[0] = 0;
  if (!valid((Window)hwnd)) return 0;
  t = window_title((Window)hwnd);
  if (t) { while (t[n] && n < cch - 1) { buf[n] = t[n]; n++; } buf[n] = 0; XFree(t); }
  return n;
}
int GetWindowTextA(void *hwnd, char *buf, int cch) { return GetWindowText(hwnd, buf, cch); }

/* UTF-8 to UTF-16 (characters of the first plane) for the W forms. */
static int widen(const char *in, unsigned short *out, int cch) {
  int n = 0; const unsigned char *p = (const unsigned char *)in;
  while (*p && n < cch - 1) {
    unsigned int c = *p++;
    if (c >= 0xE0 && p[0] && p[1]) { c = ((c & 0x0F) << 12) | ((p[0] & 0x3F) << 6) | (p[1] & 0x3F); p += 2; }
    else if (c >= 0xC0 && p[0]) { c = ((c & 0x1F) << 6) | (p[0] & 0x3F); p += 1; }
    out[n++] = (unsigned short)c;
  }
  out[n] = 0;
  return n;
}

int GetWindowTextW(void *hwnd, unsigned short *buf, int cch) {
  char tmp[1024]; int n;
  if (!buf || cch <= 0) return 0;
  n = GetWindowText(hwnd, tmp, sizeof tmp);
  return n ? widen(tmp, buf, cch) : (buf[0] = 0);
}

int GetClassName(void *hwnd, char *buf, int cch) { return cch > 0 ? (int)window_class(hwnd, buf, (unsigned int)cch) : 0; }
int GetClassNameA(void *hwnd, char *buf, int cch) { return GetClassName(hwnd, buf, cch); }
int GetClassNameW(void *hwnd, unsigned short *buf, int cch) {
  char tmp[256]; int n;
  if (!buf || cch <= 0) return 0;
  n = GetClassName(hwnd, tmp, sizeof tmp);
  return n ? widen(tmp, buf, cch) : (buf[0] = 0);
}

/* GWL_STYLE (-16): WS_VISIBLE while the window is viewable; other indexes 0. */
void *GetWindowLong(void *hwnd, int index) {
  XWindowAttributes a;
  if (index != -16 || !valid((Window)hwnd)) return NULL;
  XGetWindowAttributes(dpy, (Window)hwnd, &a);
  return (void *)(long)(a.map_state == 2 ? 0x10000000 : 0);
}
void *GetWindowLongA(void *hwnd, int index) { return GetWindowLong(hwnd, index); }
void *GetWindowLongW(void *hwnd, int index) { return GetWindowLong(hwnd, index); }
void *GetWindowLongPtr(void *hwnd, int index) { return GetWindowLong(hwnd, index); }
void *GetWindowLongPtrA(void *hwnd, int index) { return GetWindowLong(hwnd, index); }
void *GetWindowLongPtrW(void *hwnd, int index) { return GetWindowLong(hwnd, index); }
