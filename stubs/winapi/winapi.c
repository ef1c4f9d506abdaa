/*
 * winapi.c - native stand-in for the Windows user32 / kernel32 / gdi32
 * functions that MB-Comm calls (MBComm/src/NativeMethods.vb), so that the
 * program can run under Mono on Linux (X11).  Mono maps "user32", "kernel32"
 * and "gdi32" to this library with <dllmap> entries in the exe's .config.
 *
 * Build:  gcc -shared -fPIC -o libwinapi.so winapi.c -lX11
 *
 * Exported functions:
 *   GetThreadLocale        Windows LCID of the user's locale (LC_ALL /
 *                          LC_MESSAGES / LANG); unknown, C or POSIX -> 1033.
 *   RegisterWindowMessageA same id for the same name in every process: the X
 *                          server's atom for the name mapped into the
 *                          registered-message range 0xC000..0xFFFF (stable hash
 *                          of the name when there is no X display).
 *   AddFontResourceA       adds a font file for this process (fontconfig
 *                          application font, loaded with dlopen if present);
 *                          0 if the file is missing / unreadable / no font.
 *   SendMessageA           does nothing, returns 0 (see below).
 *   FindWindow, FindWindowA
 *                          finds the X top-level window titled lpWindowName and
 *                          returns the handle Mono's Windows Forms uses for it.
 *   GetKeyState            toggle state of Num Lock (key 144) from X.
 *   PostMessageA           sends an X ClientMessage of type
 *                          _SWF_PostMessageAtom, which Mono's Windows Forms
 *                          turns into a posted message for that window's
 *                          WndProc (also across processes).
 */

#define _GNU_SOURCE
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <X11/Xatom.h>
#include <dlfcn.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define EXPORT __attribute__((visibility("default")))

/* ------------------------------------------------------------------------ */
/* Shared X display: opened lazily once, all use guarded by one mutex.      */
/* ------------------------------------------------------------------------ */

static pthread_mutex_t x_lock = PTHREAD_MUTEX_INITIALIZER;
static Display *x_dpy = NULL;
static int x_tried = 0;
static int x_error_seen = 0;
static XErrorHandler x_prev_handler = NULL;

/* Errors on our own connection (e.g. BadWindow for a window that vanished
 * while the tree is being walked) are only noted; errors on any other
 * connection (Mono's own) go to the handler that was installed before. */
static int x_error_handler(Display *d, XErrorEvent *ev)
{
    if (d == x_dpy) {
        x_error_seen = 1;
        return 0;
    }
    if (x_prev_handler)
        return x_prev_handler(d, ev);
    return 0;
}

/* Lock and return the display (NULL if none; the lock is held either way). */
static Display *x_begin(void)
{
    pthread_mutex_lock(&x_lock);
    if (!x_dpy && !x_tried) {
        x_tried = 1;
        x_dpy = XOpenDisplay(NULL);
    }
    if (x_dpy) {
        x_error_seen = 0;
        x_prev_handler = XSetErrorHandler(x_error_handler);
        if (x_prev_handler == x_error_handler)
            x_prev_handler = NULL;
    }
    return x_dpy;
}

/* Sync, restore the error handler and unlock; returns 1 if an X error was
 * reported on our connection since x_begin(). */
static int x_end(void)
{
    int err = 0;
    if (x_dpy) {
        XSync(x_dpy, False);
        /* Restore the previous handler, unless someone replaced ours meanwhile. */
        XErrorHandler cur = XSetErrorHandler(x_prev_handler);
        if (cur != x_error_handler)
            XSetErrorHandler(cur);
        err = x_error_seen;
    }
    pthread_mutex_unlock(&x_lock);
    return err;
}

/* ------------------------------------------------------------------------ */
/* kernel32: GetThreadLocale                                                */
/* ------------------------------------------------------------------------ */

struct lcid_entry {
    const char *name; /* "ll_CC" or "ll" (language default) */
    int lcid;
};

static const struct lcid_entry lcid_table[] = {
    /* language + territory */
    { "en_US", 0x0409 }, { "en_GB", 0x0809 }, { "en_AU", 0x0C09 },
    { "en_CA", 0x1009 }, { "en_NZ", 0x1409 }, { "en_IE", 0x1809 },
    { "en_ZA", 0x1C09 }, { "en_IN", 0x4009 },
    { "de_DE", 0x0407 }, { "de_CH", 0x0807 }, { "de_AT", 0x0C07 },
    { "de_LU", 0x1007 }, { "de_LI", 0x1407 },
    { "fr_FR", 0x040C }, { "fr_BE", 0x080C }, { "fr_CA", 0x0C0C },
    { "fr_CH", 0x100C }, { "fr_LU", 0x140C },
    { "es_ES", 0x0C0A }, { "es_MX", 0x080A }, { "es_AR", 0x2C0A },
    { "es_CO", 0x240A }, { "es_CL", 0x340A }, { "es_US", 0x540A },
    { "it_IT", 0x0410 }, { "it_CH", 0x0810 },
    { "pt_BR", 0x0416 }, { "pt_PT", 0x0816 },
    { "nl_NL", 0x0413 }, { "nl_BE", 0x0813 },
    { "sv_SE", 0x041D }, { "sv_FI", 0x081D },
    { "zh_CN", 0x0804 }, { "zh_TW", 0x0404 }, { "zh_HK", 0x0C04 },
    { "zh_SG", 0x1004 },
    { "sr_RS", 0x241A },
    /* language only (primary / default territory) */
    { "en", 0x0409 }, { "de", 0x0407 }, { "fr", 0x040C }, { "es", 0x0C0A },
    { "it", 0x0410 }, { "pt", 0x0816 }, { "nl", 0x0413 }, { "sv", 0x041D },
    { "zh", 0x0804 }, { "pl", 0x0415 }, { "cs", 0x0405 }, { "sk", 0x041B },
    { "ru", 0x0419 }, { "uk", 0x0422 }, { "be", 0x0423 }, { "bg", 0x0402 },
    { "da", 0x0406 }, { "fi", 0x040B }, { "nb", 0x0414 }, { "no", 0x0414 },
    { "nn", 0x0814 }, { "is", 0x040F }, { "ja", 0x0411 }, { "ko", 0x0412 },
    { "hu", 0x040E }, { "tr", 0x041F }, { "el", 0x0408 }, { "ro", 0x0418 },
    { "hr", 0x041A }, { "sl", 0x0424 }, { "sr", 0x241A }, { "et", 0x0425 },
    { "lv", 0x0426 }, { "lt", 0x0427 }, { "he", 0x040D }, { "ar", 0x0401 },
    { "th", 0x041E }, { "vi", 0x042A }, { "id", 0x0421 }, { "ms", 0x043E },
    { "hi", 0x0439 }, { "ca", 0x0403 }, { "eu", 0x042D }, { "gl", 0x0456 },
    { "ga", 0x083C }, { "cy", 0x0452 }, { "af", 0x0436 }, { "sq", 0x041C },
    { "mk", 0x042F }, { "fa", 0x0429 },
    { NULL, 0 }
};

static int lcid_lookup(const char *key)
{
    for (const struct lcid_entry *e = lcid_table; e->name; e++)
        if (strcasecmp(e->name, key) == 0)
            return e->lcid;
    return 0;
}

EXPORT int GetThreadLocale(void)
{
    static const char *vars[] = { "LC_ALL", "LC_MESSAGES", "LANG" };
    const char *loc = NULL;
    for (size_t i = 0; i < sizeof vars / sizeof vars[0]; i++) {
        const char *v = getenv(vars[i]);
        if (v && *v) {
            loc = v;
            break;
        }
    }
    if (!loc)
        return 0x0409;

    /* "ll_CC.codeset@modifier" -> "ll_CC" and "ll" */
    char buf[32];
    size_t n = strcspn(loc, ".@");
    if (n == 0 || n >= sizeof buf)
        return 0x0409;
    memcpy(buf, loc, n);
    buf[n] = '\0';
    for (char *p = buf; *p; p++)
        if (*p == '-')
            *p = '_';

    if (strcmp(buf, "C") == 0 || strcmp(buf, "POSIX") == 0)
        return 0x0409;

    int lcid = lcid_lookup(buf);
    if (lcid)
        return lcid;
    char *us = strchr(buf, '_');
    if (us) {
        *us = '\0';
        lcid = lcid_lookup(buf);
        if (lcid)
            return lcid;
    }
    return 0x0409;
}

/* ------------------------------------------------------------------------ */
/* user32: RegisterWindowMessageA                                           */
/* ------------------------------------------------------------------------ */

EXPORT unsigned int RegisterWindowMessageA(const char *lpString)
{
    if (!lpString || !*lpString)
        return 0; /* Windows fails for an empty name */

    unsigned int id = 0;
    Display *d = x_begin();
    if (d) {
        Atom a = XInternAtom(d, lpString, False);
        if (a != None)
            id = 0xC000u + (unsigned int)(a % 0x4000u);
    }
    x_end();
    if (id)
        return id;

    /* No X display: stable FNV-1a hash of the name. */
    uint32_t h = 2166136261u;
    for (const unsigned char *p = (const unsigned char *)lpString; *p; p++) {
        h ^= *p;
        h *= 16777619u;
    }
    return 0xC000u + (h % 0x4000u);
}

/* ------------------------------------------------------------------------ */
/* gdi32: AddFontResourceA                                                  */
/* ------------------------------------------------------------------------ */

/* Recognise TrueType / OpenType / collection / Type 1 font files by header. */
static int looks_like_font(const unsigned char *h, size_t n)
{
    if (n < 4)
        return 0;
    if (memcmp(h, "\x00\x01\x00\x00", 4) == 0) return 1; /* TrueType */
    if (memcmp(h, "OTTO", 4) == 0) return 1;             /* OpenType CFF */
    if (memcmp(h, "true", 4) == 0) return 1;             /* Apple TrueType */
    if (memcmp(h, "typ1", 4) == 0) return 1;
    if (memcmp(h, "ttcf", 4) == 0) return 1;             /* collection */
    if (memcmp(h, "wOFF", 4) == 0) return 1;
    if (memcmp(h, "wOF2", 4) == 0) return 1;
    if (n >= 2 && h[0] == 0x80 && h[1] == 0x01) return 1; /* PFB */
    if (n >= 14 && memcmp(h, "%!PS-AdobeFont", 14) == 0) return 1;
    if (n >= 10 && memcmp(h, "%!FontType", 10) == 0) return 1;
    return 0;
}

typedef int (*FcConfigAppFontAddFile_t)(void *config, const unsigned char *file);

EXPORT int AddFontResourceA(const char *lpFileName)
{
    if (!lpFileName || !*lpFileName)
        return 0;

    /* The caller builds a Windows path (dir & "\AMILANO_SP.TTF"). */
    char *path = strdup(lpFileName);
    if (!path)
        return 0;
    for (char *p = path; *p; p++)
        if (*p == '\\')
            *p = '/';

    int result = 0;
    FILE *f = fopen(path, "rb");
    if (f) {
        unsigned char head[16];
        size_t n = fread(head, 1, sizeof head, f);
        fclose(f);
        if (looks_like_font(head, n)) {
            result = 1;
            /* Make it an application font of this process if fontconfig is
             * there (libgdiplus lists fonts through fontconfig's current
             * configuration).  Loaded at run time so -lfontconfig is not
             * needed at build time. */
            static pthread_mutex_t fc_lock = PTHREAD_MUTEX_INITIALIZER;
            pthread_mutex_lock(&fc_lock);
            void *fc = dlopen("libfontconfig.so.1", RTLD_NOW | RTLD_GLOBAL);
            if (fc) {
                FcConfigAppFontAddFile_t add =
                    (FcConfigAppFontAddFile_t)dlsym(fc, "FcConfigAppFontAddFile");
                if (add && !add(NULL, (const unsigned char *)path))
                    result = 0; /* fontconfig could not use the file */
            }
            pthread_mutex_unlock(&fc_lock);
        }
    }
    free(path);
    return result;
}

/* ------------------------------------------------------------------------ */
/* user32: SendMessageA                                                     */
/* ------------------------------------------------------------------------ */

/* MB-Comm only calls this with message 178 (0xB2, EM_GETRECT; the result is
 * not used) on the RichTextBox's handle from its Resize handler.  There is no
 * Win32 edit control behind a Mono RichTextBox, so this deliberately does
 * nothing and returns 0 (the RECT at lParam is left untouched). */
EXPORT int SendMessageA(int hwnd, int wMsg, int wParam, void *lParam)
{
    (void)hwnd; (void)wMsg; (void)wParam; (void)lParam;
    return 0;
}

/* ------------------------------------------------------------------------ */
/* user32: FindWindow / FindWindowA                                         */
/* ------------------------------------------------------------------------ */

/* Window title in UTF-8 (_NET_WM_NAME, else WM_NAME); caller frees. */
static char *window_title(Display *d, Window w)
{
    Atom net_wm_name = XInternAtom(d, "_NET_WM_NAME", False);
    Atom utf8 = XInternAtom(d, "UTF8_STRING", False);
    Atom type;
    int format;
    unsigned long nitems, after;
    unsigned char *data = NULL;

    if (XGetWindowProperty(d, w, net_wm_name, 0, 4096, False, utf8, &type,
                           &format, &nitems, &after, &data) == Success
        && data && type == utf8 && format == 8) {
        char *s = strndup((char *)data, nitems);
        XFree(data);
        return s;
    }
    if (data)
        XFree(data);
    data = NULL;

    if (XGetWindowProperty(d, w, XA_WM_NAME, 0, 4096, False, AnyPropertyType,
                           &type, &format, &nitems, &after, &data) == Success
        && data && format == 8) {
        char *s;
        if (type == XA_STRING) {
            /* Latin-1 -> UTF-8 */
            s = malloc(nitems * 2 + 1);
            if (s) {
                char *o = s;
                for (unsigned long i = 0; i < nitems; i++) {
                    unsigned char c = data[i];
                    if (c < 0x80) {
                        *o++ = (char)c;
                    } else {
                        *o++ = (char)(0xC0 | (c >> 6));
                        *o++ = (char)(0x80 | (c & 0x3F));
                    }
                }
                *o = '\0';
            }
        } else {
            s = strndup((char *)data, nitems); /* UTF8_STRING / COMPOUND_TEXT */
        }
        XFree(data);
        return s;
    }
    if (data)
        XFree(data);
    return NULL;
}

static int class_matches(Display *d, Window w, const char *cls)
{
    if (!cls || !*cls)
        return 1;
    XClassHint hint = { NULL, NULL };
    int ok = 0;
    if (XGetClassHint(d, w, &hint)) {
        ok = (hint.res_class && strcmp(hint.res_class, cls) == 0)
             || (hint.res_name && strcmp(hint.res_name, cls) == 0);
    }
    if (hint.res_name) XFree(hint.res_name);
    if (hint.res_class) XFree(hint.res_class);
    return ok;
}

static int window_matches(Display *d, Window w, const char *cls, const char *title)
{
    if (title) {
        char *t = window_title(d, w);
        int eq = t && strcmp(t, title) == 0;
        free(t);
        if (!eq)
            return 0;
    }
    return class_matches(d, w, cls);
}

/* The handle Mono uses for a form (Control.Handle) is its X client window,
 * the child of the titled top-level ("whole") window.  Mono creates the
 * client window first, so it is the lowest child in stacking order (the
 * first one XQueryTree reports). */
static Window mono_handle_of(Display *d, Window titled)
{
    Window root, parent, *kids = NULL;
    unsigned int nkids = 0;
    Window result = titled;
    if (XQueryTree(d, titled, &root, &parent, &kids, &nkids) && nkids > 0)
        result = kids[0];
    if (kids)
        XFree(kids);
    return result;
}

/* Depth-first search; a deeper matching window wins over a matching
 * ancestor (a window manager's frame may carry the same title). */
static Window find_titled(Display *d, Window w, const char *cls, const char *title, int depth)
{
    Window root, parent, *kids = NULL;
    unsigned int nkids = 0;
    Window found = 0;

    if (depth > 64)
        return 0;
    if (XQueryTree(d, w, &root, &parent, &kids, &nkids)) {
        /* top of the stacking order first, like Windows' Z order */
        for (unsigned int i = nkids; i-- > 0 && !found;)
            found = find_titled(d, kids[i], cls, title, depth + 1);
    }
    if (kids)
        XFree(kids);
    if (!found && depth > 0 && window_matches(d, w, cls, title))
        found = w;
    return found;
}

EXPORT void *FindWindowA(const char *lpClassName, const char *lpWindowName)
{
    Window result = 0;
    if ((!lpClassName || !*lpClassName) && !lpWindowName)
        return NULL; /* nothing to look for */
    Display *d = x_begin();
    if (d) {
        Window titled = find_titled(d, DefaultRootWindow(d), lpClassName, lpWindowName, 0);
        if (titled)
            result = mono_handle_of(d, titled);
    }
    x_end();
    return (void *)(uintptr_t)result;
}

EXPORT void *FindWindow(const char *lpClassName, const char *lpWindowName)
{
    return FindWindowA(lpClassName, lpWindowName);
}

/* ------------------------------------------------------------------------ */
/* user32: PostMessageA                                                     */
/* ------------------------------------------------------------------------ */

EXPORT unsigned int PostMessageA(unsigned int hwnd, unsigned int wMsg,
                                 unsigned int wParam, unsigned int lParam)
{
    if (hwnd == 0)
        return 0;
    int ok = 0;
    Display *d = x_begin();
    if (d) {
        XEvent ev;
        memset(&ev, 0, sizeof ev);
        ev.xclient.type = ClientMessage;
        ev.xclient.display = d;
        ev.xclient.window = (Window)hwnd;
        ev.xclient.message_type = XInternAtom(d, "_SWF_PostMessageAtom", False);
        ev.xclient.format = 32;
        ev.xclient.data.l[0] = (long)hwnd;
        ev.xclient.data.l[1] = (long)wMsg;
        ev.xclient.data.l[2] = (long)wParam;
        ev.xclient.data.l[3] = (long)lParam;
        /* empty event mask: delivered to the client that created the window */
        ok = XSendEvent(d, (Window)hwnd, False, NoEventMask, &ev) != 0;
        XFlush(d);
    }
    if (x_end())           /* XSync: a BadWindow for a stale hwnd shows here */
        ok = 0;
    return ok ? 1u : 0u;
}

/* ------------------------------------------------------------------------ */
/* user32: GetKeyState                                                      */
/* ------------------------------------------------------------------------ */

/* Only the toggle state (low bit) of VK_NUMLOCK (144) is given, from the X
 * keyboard's Num Lock modifier; every other key reads as up and untoggled. */
EXPORT short GetKeyState(int nVirtKey)
{
    short state = 0;
    Display *d = x_begin();
    if (d && nVirtKey == 144) {
        Window root, child;
        int rx, ry, wx, wy;
        unsigned int mask = 0;
        XQueryPointer(d, DefaultRootWindow(d), &root, &child, &rx, &ry, &wx, &wy, &mask);
        if (mask & Mod2Mask)
            state = 1;
    }
    x_end();
    return state;
}
