/* Stand-in for the Windows host DLL user32: FindWindowA, SendMessageA and PostMessageA, built
   as libuser32.so for Mono over Xlib on the current DISPLAY. A window is a top-level X window
   and its title is its WM_NAME; WM_CLOSE is sent as a WM_DELETE_WINDOW client message, which
   Mono's Windows Forms takes as a close. */
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

#define WM_CLOSE 0x10

/* A window that is gone gives an X error; the caller sees it as a failed call. */
static int ignore_error(Display *d, XErrorEvent *e)
{
    (void)d; (void)e;
    return 0;
}

static Display *display(void)
{
    static Display *d;
    if (!d && (d = XOpenDisplay(NULL))) XSetErrorHandler(ignore_error);
    return d;
}

/* The first top-level window named title, or 0. The class name is not used. */
int FindWindowA(const char *class_name, const char *title)
{
    Display *d = display();
    Window root, parent, *children = NULL, found = 0;
    unsigned int n, i;
    (void)class_name;
    if (!d || !title || !XQueryTree(d, DefaultRootWindow(d), &root, &parent, &children, &n))
        return 0;
    for (i = 0; i < n && !found; i++) {
        char *name = NULL;
        if (XFetchName(d, children[i], &name) && name && strcmp(name, title) == 0)
            found = children[i];
        if (name) XFree(name);
    }
    if (children) XFree(children);
    return (int)found;
}

static int close_window(long hwnd, int msg)
{
    Display *d = display();
    XEvent e;
    if (!d || msg != WM_CLOSE) return 0;
    memset(&e, 0, sizeof e);
    e.xclient.type = ClientMessage;
    e.xclient.window = hwnd;
    e.xclient.message_type = XInternAtom(d, "WM_PROTOCOLS", False);
    e.xclient.format = 32;
    e.xclient.data.l[0] = XInternAtom(d, "WM_DELETE_WINDOW", False);
    e.xclient.data.l[1] = CurrentTime;
    XSendEvent(d, hwnd, False, NoEventMask, &e);
    XSync(d, False);
    return 1;
}

/* Like Windows, it returns once the window has handled the message: here, once it is gone or
   after two seconds. */
int SendMessageA(long hwnd, int msg, int wparam, const char *lparam)
{
    XWindowAttributes a;
    int i, sent = close_window(hwnd, msg);
    (void)wparam; (void)lparam;
    for (i = 0; sent && i < 40 && XGetWindowAttributes(display(), hwnd, &a); i++)
        usleep(50000);
    return 0;
}

int PostMessageA(long hwnd, int msg, int wparam, const char *lparam)
{
    (void)wparam; (void)lparam;
    return close_window(hwnd, msg);
}
