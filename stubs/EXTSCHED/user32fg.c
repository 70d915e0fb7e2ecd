/*
 * Stand-in for the two user32 calls the scheduler (MibeRex, 002) declares, SetForegroundWindow
 * and SetFocus, as libuser32fg.so mapped with <dllmap dll="user32"> in MibeRex.exe.config: the
 * window (an X11 window id under Mono) is raised and given the input focus through libX11.
 * A null window is refused (0), as user32 does.
 */
#include <dlfcn.h>
#include <stdint.h>

typedef void *(*open_fn)(const char *);
typedef int (*win_fn)(void *, unsigned long);
typedef int (*focus_fn)(void *, unsigned long, int, unsigned long);
typedef int (*close_fn)(void *);

static intptr_t raise_window(intptr_t hwnd, int focus)
{
    if (!hwnd) return 0;
    void *x11 = dlopen("libX11.so.6", RTLD_LAZY);
    if (!x11) return 0;
    open_fn xopen = (open_fn)dlsym(x11, "XOpenDisplay");
    win_fn xraise = (win_fn)dlsym(x11, "XRaiseWindow");
    focus_fn xfocus = (focus_fn)dlsym(x11, "XSetInputFocus");
    close_fn xclose = (close_fn)dlsym(x11, "XCloseDisplay");
    void *dpy = xopen ? xopen(0) : 0;
    if (!dpy) return 0;
    if (!focus) xraise(dpy, (unsigned long)hwnd);
    xfocus(dpy, (unsigned long)hwnd, 1 /* RevertToPointerRoot */, 0 /* CurrentTime */);
    xclose(dpy);
    return hwnd;
}

intptr_t SetForegroundWindow(intptr_t hwnd) { return raise_window(hwnd, 0) ? 1 : 0; }
intptr_t SetFocus(intptr_t hwnd) { return raise_window(hwnd, 1); }
