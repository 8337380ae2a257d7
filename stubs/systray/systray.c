/* Stand-in for the desktop's system tray (notification area) under Xvfb: not a desktop panel.
 * It owns _NET_SYSTEM_TRAY_S0 and docks each icon window that asks (XEmbed system tray
 * protocol, SYSTEM_TRAY_REQUEST_DOCK) in a small strip at the top right of the screen, so that
 * SyraVik's NotifyIcon (Mono) shows, takes clicks and opens its menu. Build: sh build.sh */
#include <X11/Xlib.h>
#include <stdio.h>
#include <string.h>

int main(void)
{
    Display *d = XOpenDisplay(NULL);
    if (!d) { fprintf(stderr, "systray: no display\n"); return 1; }
    int scr = DefaultScreen(d), x = 2;
    Window root = RootWindow(d, scr);
    Window tray = XCreateSimpleWindow(d, root, DisplayWidth(d, scr) - 200, 0, 200, 28, 0, 0, 0x404040);
    Atom sel = XInternAtom(d, "_NET_SYSTEM_TRAY_S0", False);
    Atom opcode = XInternAtom(d, "_NET_SYSTEM_TRAY_OPCODE", False);
    Atom xembed = XInternAtom(d, "_XEMBED", False);
    XSelectInput(d, tray, SubstructureNotifyMask);
    XMapWindow(d, tray);
    XSetSelectionOwner(d, sel, tray, CurrentTime);
    if (XGetSelectionOwner(d, sel) != tray) { fprintf(stderr, "systray: another tray runs\n"); return 1; }
    XEvent m;
    memset(&m, 0, sizeof m);
    m.xclient.type = ClientMessage;
    m.xclient.window = root;
    m.xclient.message_type = XInternAtom(d, "MANAGER", False);
    m.xclient.format = 32;
    m.xclient.data.l[0] = CurrentTime;
    m.xclient.data.l[1] = sel;
    m.xclient.data.l[2] = tray;
    XSendEvent(d, root, False, StructureNotifyMask, &m);
    XFlush(d);
    printf("systray: ready (window 0x%lx)\n", tray);
    fflush(stdout);
    for (;;) {
        XEvent e;
        XNextEvent(d, &e);
        if (e.type != ClientMessage || e.xclient.message_type != opcode || e.xclient.data.l[1] != 0)
            continue;
        Window icon = e.xclient.data.l[2];
        XReparentWindow(d, icon, tray, x, 2);
        XResizeWindow(d, icon, 24, 24);
        XMapWindow(d, icon);
        memset(&m, 0, sizeof m);
        m.xclient.type = ClientMessage;
        m.xclient.window = icon;
        m.xclient.message_type = xembed;
        m.xclient.format = 32;
        m.xclient.data.l[0] = CurrentTime;
        m.xclient.data.l[1] = 0; /* XEMBED_EMBEDDED_NOTIFY */
        m.xclient.data.l[3] = tray;
        XSendEvent(d, icon, False, NoEventMask, &m);
        XFlush(d);
        printf("systray: docked 0x%lx at %d\n", icon, DisplayWidth(d, scr) - 200 + x);
        fflush(stdout);
        x += 26;
    }
}
