/* Stand-in for Windows' user32, for CloseApp under Mono on Linux: the five calls that
   CloseApplication declares, done with Xlib on the X display named by DISPLAY.
   Window handles are X window ids, passed as 32-bit ints like the Declares' Integers. */
#include <string.h>
#include <X11/Xlib.h>

#define GW_HWNDNEXT 2
#define GW_CHILD 5
#define WM_CLOSE 0x10

static Display *dpy;
static XErrorHandler other_errors;

/* A window can go away while it is walked or closed; user32 then just fails the call, so errors
   on this connection are dropped instead of reaching Mono's handler, which prints them. */
static int drop_own_errors(Display *d, XErrorEvent *error)
{
    return d == dpy ? 0 : other_errors(d, error);
}

static Display *display(void)
{
    if (!dpy) {
        dpy = XOpenDisplay(NULL);
        other_errors = XSetErrorHandler(drop_own_errors);
    }
    return dpy;
}

int GetDesktopWindow(void)
{
    return (int)DefaultRootWindow(display());
}

/* XQueryTree lists children from the bottom of the stacking order to the top. */
int GetWindow(int hwnd, int cmd)
{
    Window root, parent, *children = NULL;
    unsigned int n = 0, i;
    int found = 0;

    if (cmd == GW_CHILD) {
        if (XQueryTree(display(), hwnd, &root, &parent, &children, &n) && n > 0)
            found = (int)children[n - 1];
    } else if (cmd == GW_HWNDNEXT) {
        if (XQueryTree(display(), hwnd, &root, &parent, &children, &n)) {
            if (children)
                XFree(children);
            children = NULL;
            if (parent && XQueryTree(display(), parent, &root, &parent, &children, &n))
                for (i = 1; i < n; i++)
                    if (children[i] == (Window)hwnd)
                        found = (int)children[i - 1];
        }
    }
    if (children)
        XFree(children);
    return found;
}

int GetWindowTextLengthA(int hwnd)
{
    char *name = NULL;
    int len = 0;

    if (XFetchName(display(), hwnd, &name) && name) {
        len = (int)strlen(name);
        XFree(name);
    }
    return len;
}

int GetWindowTextA(int hwnd, char *buffer, int cch)
{
    char *name = NULL;
    int len = 0;

    if (cch <= 0)
        return 0;
    if (XFetchName(display(), hwnd, &name) && name) {
        len = (int)strlen(name);
        if (len > cch - 1)
            len = cch - 1;
        memcpy(buffer, name, len);
        XFree(name);
    }
    buffer[len] = '\0';
    return len;
}

int SendMessageA(int hwnd, int msg, int wParam, int lParam)
{
    XEvent ev;

    if (msg == WM_CLOSE) {
        memset(&ev, 0, sizeof ev);
        ev.xclient.type = ClientMessage;
        ev.xclient.window = hwnd;
        ev.xclient.message_type = XInternAtom(display(), "WM_PROTOCOLS", False);
        ev.xclient.format = 32;
        ev.xclient.data.l[0] = XInternAtom(display(), "WM_DELETE_WINDOW", False);
        ev.xclient.data.l[1] = CurrentTime;
        XSendEvent(display(), hwnd, False, NoEventMask, &ev);
        XFlush(display());
    }
    return 0;
}
