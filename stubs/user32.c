/* Stand-in for the three functions the screensaver declares from the Windows library user32,
 * which is not here. The build compiles it into libuser32.so beside the program.
 * FindWindowA looks for a window of the X display (DISPLAY) whose title is the given name. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>

static int ignore_errors(Display *display, XErrorEvent *error) { return 0; }

static Window find(Display *display, Window window, const char *cls, const char *name)
{
	Window root, parent, *children = NULL, found = 0;
	unsigned int count, i;
	char *title = NULL;
	XClassHint hint = { NULL, NULL };

	if (XFetchName(display, window, &title) && title) {
		int match = strcmp(title, name) == 0;
		if (match && cls) {
			match = XGetClassHint(display, window, &hint) && hint.res_class && strcmp(hint.res_class, cls) == 0;
			if (hint.res_name) XFree(hint.res_name);
			if (hint.res_class) XFree(hint.res_class);
		}
		XFree(title);
		if (match) return window;
	}
	if (!XQueryTree(display, window, &root, &parent, &children, &count)) return 0;
	for (i = 0; i < count && !found; i++) found = find(display, children[i], cls, name);
	if (children) XFree(children);
	return found;
}

intptr_t FindWindowA(const char *lpClassName, const char *lpWindowName)
{
	Display *display;
	Window found;
	XErrorHandler previous;

	if (!lpWindowName || !(display = XOpenDisplay(NULL))) return 0;
	/* A window may close while it is read: ignore that error, then put back the process's handler. */
	previous = XSetErrorHandler(ignore_errors);
	found = find(display, DefaultRootWindow(display), lpClassName, lpWindowName);
	XSync(display, False);
	XSetErrorHandler(previous);
	XCloseDisplay(display);
	return (intptr_t)found;
}

/* Plain stand-ins: no system flag to set, no cursor to hide; both report success. */
int SystemParametersInfoA(unsigned int uiAction, unsigned int uiParam, void *pvParam, unsigned int fWinIni)
{
	return 1;
}

int ShowCursor(int bShow)
{
	static int counter = 0;
	counter += bShow ? 1 : -1;
	return counter;
}
