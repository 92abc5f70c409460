/* Stand-in for Windows' user32 under Mono: SetWindowPos (restacking only, reports success),
 * GetAsyncKeyState and GetKeyState (Shift/Ctrl read from the X display; down => 0x8000).
 * Loaded with LD_PRELOAD it also turns "\" into "/" in paths that native image I/O
 * (libgdiplus, libpng, libtiff, libgif) opens, which MONO_IOMAP does not map, and
 * runs a URL that Mono tries to start as a program as "xdg-open URL" (see below).
 * gcc -shared -fPIC -O2 -o libuser32.so user32.c -ldl -lX11 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <fcntl.h>
#include <stdarg.h>
#include <stdio.h>
#include <string.h>
#include <unistd.h>
#include <sys/stat.h>
#include <X11/Xlib.h>
#include <X11/keysym.h>

int SetWindowPos(int h, int after, int x, int y, int cx, int cy, int f) { return 1; }

static Display *dpy;
static char km[32];

static int down(KeySym k)
{
	KeyCode c = XKeysymToKeycode(dpy, k);
	return c && (km[c >> 3] >> (c & 7) & 1);
}

short GetAsyncKeyState(int vk)
{
	static int tried;
	int r = 0;
	if (!tried) { tried = 1; dpy = XOpenDisplay(NULL); }
	if (!dpy) return 0;
	XQueryKeymap(dpy, km);
	switch (vk) {
	case 0x10: r = down(XK_Shift_L) || down(XK_Shift_R); break;
	case 0x11: r = down(XK_Control_L) || down(XK_Control_R); break;
	case 0xA0: r = down(XK_Shift_L); break;
	case 0xA1: r = down(XK_Shift_R); break;
	case 0xA2: r = down(XK_Control_L); break;
	case 0xA3: r = down(XK_Control_R); break;
	}
	return r ? (short)0x8000 : 0;
}

int GetKeyState(long vk) { return GetAsyncKeyState((int)vk); }

/* Copies p into b with "\" turned into "/"; returns p untouched when it has none. */
static const char *fix(const char *p, char *b)
{
	char *s;
	if (!p || !strchr(p, '\\') || strlen(p) >= 4096) return p;
	strcpy(b, p);
	for (s = b; (s = strchr(s, '\\')); ) *s = '/';
	return b;
}

#define FOPEN(name) FILE *name(const char *p, const char *m) \
{ static FILE *(*f)(const char *, const char *); char b[4096]; \
  if (!f) f = dlsym(RTLD_NEXT, #name); \
  return f(fix(p, b), m); }
FOPEN(fopen)
FOPEN(fopen64)

#define OPEN(name) int name(const char *p, int fl, ...) \
{ static int (*f)(const char *, int, ...); char b[4096]; va_list a; int m; \
  va_start(a, fl); m = va_arg(a, int); va_end(a); \
  if (!f) f = dlsym(RTLD_NEXT, #name); \
  return f(fix(p, b), fl, m); }
OPEN(open)
OPEN(open64)

/* Process.Start(URL): Mono 6.8 finds xdg-open but gives up before running it. It first
 * tries the URL as a program at cwd/URL: such a path here looks like an executable file
 * (/bin/sh) and is run as "xdg-open URL". */
static const char *url(const char *p)
{
	const char *s = p ? strstr(p, "://") : 0;
	if (!s) return 0;
	while (s > p && s[-1] != '/') s--;
	return s;
}

int access(const char *p, int m)
{
	static int (*f)(const char *, int);
	if (!f) f = dlsym(RTLD_NEXT, "access");
	return f(url(p) ? "/bin/sh" : p, m);
}

int stat(const char *p, struct stat *b)
{
	static int (*f)(const char *, struct stat *);
	if (!f) f = dlsym(RTLD_NEXT, "stat");
	return f(url(p) ? "/bin/sh" : p, b);
}

int execve(const char *p, char *const a[], char *const e[])
{
	static int (*f)(const char *, char *const[], char *const[]);
	char *x[] = { "xdg-open", (char *)url(p), 0 };
	if (x[1]) return execvpe(x[0], x, e);
	if (!f) f = dlsym(RTLD_NEXT, "execve");
	return f(p, a, e);
}
