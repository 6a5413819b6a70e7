/* Stand-in for user32.dll (Windows): a table of windows with their window procedures (RegisterClassEx, CreateWindowEx, SendMessage, PostMessage, FindWindow, ...); the other calls answer as a desktop with no other windows. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <errno.h>
#include <dlfcn.h>
#include <pthread.h>
#include "win32_common.h"

#define EXPORT __attribute__((visibility("default")))
#define ERROR_INVALID_PARAMETER 87
#define ERROR_INVALID_WINDOW_HANDLE 1400
#define ERROR_CLASS_ALREADY_EXISTS 1410
#define ERROR_CLASS_DOES_NOT_EXIST 1411
#define ERROR_CLASS_HAS_WINDOWS 1412
#define ERROR_RESOURCE_TYPE_NOT_FOUND 1813
#define WM_CREATE 0x0001
#define WM_DESTROY 0x0002
#define WM_CLOSE 0x0010
#define WM_NCDESTROY 0x0082
#define HWND_BROADCAST ((void *)0xFFFF)

typedef intptr_t (*WNDPROC)(void *hwnd, int msg, intptr_t wp, intptr_t lp);

/* WNDCLASSEX as the callers lay it out (pointer-sized handles, strings in the declared charset). */
typedef struct {
    uint32_t cbSize, style;
    WNDPROC lpfnWndProc;
    int32_t cbClsExtra, cbWndExtra;
    void *hInstance, *hIcon, *hCursor, *hbrBackground;
    const void *lpszMenuName, *lpszClassName;
    void *hIconSm;
} WNDCLASSEX;

typedef struct {
    void *lpCreateParams, *hInstance, *hMenu, *hwndParent;
    int32_t cy, cx, y, x;
    int32_t style;
    const char *lpszName, *lpszClass;
    uint32_t dwExStyle;
} CREATESTRUCT;

typedef struct Class { char *name; void *inst; WNDPROC proc; uint16_t atom; struct Class *next; } Class;
typedef struct Wnd { char *title; Class *cls; void *parent; int alive; struct Wnd *next; } Wnd;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Class *classes;
static Wnd *windows;
static uint16_t next_atom = 0xC100;

static void set_error(int e) { errno = e; }

/* A window's handle is its table entry. */
static Wnd *find_wnd(void *h)
{
    for (Wnd *w = windows; w; w = w->next) if ((void *)w == h && w->alive) return w;
    return NULL;
}

static Class *find_class(const char *name, void *inst)
{
    for (Class *c = classes; c; c = c->next)
        if (name && ci_cmp(c->name, name) == 0 && (!inst || !c->inst || c->inst == inst)) return c;
    return NULL;
}

/* A class name given as an atom (MAKEINTATOM) instead of a string. */
static Class *find_class_ptr(const void *p, int wide, void *inst)
{
    if ((uintptr_t)p < 0x10000) {
        for (Class *c = classes; c; c = c->next) if (c->atom == (uint16_t)(uintptr_t)p) return c;
        return NULL;
    }
    char *n = wide ? w2u(p) : strdup(p);
    Class *c = find_class(n, inst);
    free(n);
    return c;
}

/* A window procedure's answer to a message, or 0 for a window not in the table. */
static intptr_t deliver(void *h, int msg, intptr_t wp, intptr_t lp, int *ok)
{
    pthread_mutex_lock(&lock);
    Wnd *w = find_wnd(h);
    WNDPROC proc = w ? w->cls->proc : NULL;
    pthread_mutex_unlock(&lock);
    *ok = w != NULL;
    if (!w) { set_error(ERROR_INVALID_WINDOW_HANDLE); return 0; }
    return proc ? proc(h, msg, wp, lp) : 0;
}

static uint16_t register_class(const WNDCLASSEX *wc, int wide)
{
    if (!wc || !wc->lpszClassName || (uintptr_t)wc->lpszClassName < 0x10000) { set_error(ERROR_INVALID_PARAMETER); return 0; }
    char *name = wide ? w2u(wc->lpszClassName) : strdup(wc->lpszClassName);
    pthread_mutex_lock(&lock);
    if (find_class(name, wc->hInstance)) {
        pthread_mutex_unlock(&lock);
        free(name);
        set_error(ERROR_CLASS_ALREADY_EXISTS);
        return 0;
    }
    Class *c = calloc(1, sizeof *c);
    c->name = name;
    c->inst = wc->hInstance;
    c->proc = wc->lpfnWndProc;
    c->atom = next_atom++;
    c->next = classes;
    classes = c;
    pthread_mutex_unlock(&lock);
    return c->atom;
}

EXPORT uint16_t RegisterClassExA(const WNDCLASSEX *wc) { return register_class(wc, 0); }
EXPORT uint16_t RegisterClassEx(const WNDCLASSEX *wc) { return register_class(wc, 0); }
EXPORT uint16_t RegisterClassExW(const WNDCLASSEX *wc) { return register_class(wc, 1); }

static int unregister_class(const void *name, int wide, void *inst)
{
    pthread_mutex_lock(&lock);
    Class *c = find_class_ptr(name, wide, inst);
    int busy = 0;
    for (Wnd *w = windows; c && w; w = w->next) if (w->alive && w->cls == c) busy = 1;
    if (!c || busy) {
        pthread_mutex_unlock(&lock);
        set_error(c ? ERROR_CLASS_HAS_WINDOWS : ERROR_CLASS_DOES_NOT_EXIST);
        return 0;
    }
    for (Class **pc = &classes; *pc; pc = &(*pc)->next)
        if (*pc == c) { *pc = c->next; break; }
    pthread_mutex_unlock(&lock);
    free(c->name);
    free(c);
    return 1;
}

EXPORT int UnregisterClassA(const char *name, void *inst) { return unregister_class(name, 0, inst); }
EXPORT int UnregisterClass(const char *name, void *inst) { return unregister_class(name, 0, inst); }
EXPORT int UnregisterClassW(const WCHAR16 *name, void *inst) { return unregister_class(name, 1, inst); }

static void *create_window(uint32_t ex, const void *cls, const void *title, int wide, int32_t style, int x, int y,
                           int cx, int cy, void *parent, void *menu, void *inst, void *param)
{
    pthread_mutex_lock(&lock);
    Class *c = find_class_ptr(cls, wide, inst);
    if (!c) {
        pthread_mutex_unlock(&lock);
        set_error(ERROR_CLASS_DOES_NOT_EXIST);
        return NULL;
    }
    Wnd *w = calloc(1, sizeof *w);
    w->title = title ? (wide ? w2u(title) : strdup(title)) : strdup("");
    w->cls = c;
    w->parent = parent;
    w->alive = 1;
    w->next = windows;
    windows = w;
    pthread_mutex_unlock(&lock);
    CREATESTRUCT cs = {param, inst, menu, parent, cy, cx, y, x, style, w->title, c->name, ex};
    if (c->proc && c->proc(w, WM_CREATE, 0, (intptr_t)&cs) == -1) {
        pthread_mutex_lock(&lock);
        w->alive = 0;
        pthread_mutex_unlock(&lock);
        return NULL;
    }
    return w;
}

EXPORT void *CreateWindowExA(uint32_t ex, const char *cls, const char *title, int32_t style, int x, int y, int cx, int cy,
                             void *parent, void *menu, void *inst, void *param)
{ return create_window(ex, cls, title, 0, style, x, y, cx, cy, parent, menu, inst, param); }
EXPORT void *CreateWindowEx(uint32_t ex, const char *cls, const char *title, int32_t style, int x, int y, int cx, int cy,
                            void *parent, void *menu, void *inst, void *param)
{ return create_window(ex, cls, title, 0, style, x, y, cx, cy, parent, menu, inst, param); }
EXPORT void *CreateWindowExW(uint32_t ex, const WCHAR16 *cls, const WCHAR16 *title, int32_t style, int x, int y, int cx, int cy,
                             void *parent, void *menu, void *inst, void *param)
{ return create_window(ex, cls, title, 1, style, x, y, cx, cy, parent, menu, inst, param); }

/* WM_DESTROY then WM_NCDESTROY to the window (children first), then it leaves the table. */
EXPORT int DestroyWindow(void *h)
{
    pthread_mutex_lock(&lock);
    Wnd *w = find_wnd(h);
    pthread_mutex_unlock(&lock);
    if (!w) { set_error(ERROR_INVALID_WINDOW_HANDLE); return 0; }
    for (;;) {
        Wnd *child = NULL;
        pthread_mutex_lock(&lock);
        for (Wnd *c = windows; c; c = c->next) if (c->alive && c->parent == h) { child = c; break; }
        pthread_mutex_unlock(&lock);
        if (!child) break;
        DestroyWindow(child);
    }
    int ok;
    deliver(h, WM_DESTROY, 0, 0, &ok);
    deliver(h, WM_NCDESTROY, 0, 0, &ok);
    pthread_mutex_lock(&lock);
    w->alive = 0;                 /* the entry stays, so a stale handle is never reused */
    free(w->title);
    w->title = NULL;
    pthread_mutex_unlock(&lock);
    return 1;
}

/* Default processing: WM_CLOSE destroys the window; everything else answers 0. */
static intptr_t def_proc(void *h, int msg, intptr_t wp, intptr_t lp)
{
    if (msg == WM_CLOSE) DestroyWindow(h);
    return 0;
}
EXPORT intptr_t DefWindowProcA(void *h, int msg, intptr_t wp, intptr_t lp) { return def_proc(h, msg, wp, lp); }
EXPORT intptr_t DefWindowProc(void *h, int msg, intptr_t wp, intptr_t lp) { return def_proc(h, msg, wp, lp); }
EXPORT intptr_t DefWindowProcW(void *h, int msg, intptr_t wp, intptr_t lp) { return def_proc(h, msg, wp, lp); }

/* Top-level windows of the table, as a snapshot. */
static int top_level(Wnd ***out)
{
    pthread_mutex_lock(&lock);
    int n = 0;
    for (Wnd *w = windows; w; w = w->next) if (w->alive && !w->parent) n++;
    *out = malloc(sizeof(Wnd *) * (n + 1));
    n = 0;
    for (Wnd *w = windows; w; w = w->next) if (w->alive && !w->parent) (*out)[n++] = w;
    pthread_mutex_unlock(&lock);
    return n;
}

static intptr_t send_message(void *h, int msg, intptr_t wp, intptr_t lp)
{
    int ok;
    if (h == HWND_BROADCAST) {
        Wnd **all;
        int n = top_level(&all);
        for (int i = 0; i < n; i++) deliver(all[i], msg, wp, lp, &ok);
        free(all);
        return 0;
    }
    return deliver(h, msg, wp, lp, &ok);
}
EXPORT intptr_t SendMessageA(void *h, int msg, intptr_t wp, intptr_t lp) { return send_message(h, msg, wp, lp); }
EXPORT intptr_t SendMessage(void *h, int msg, intptr_t wp, intptr_t lp) { return send_message(h, msg, wp, lp); }
EXPORT intptr_t SendMessageW(void *h, int msg, intptr_t wp, intptr_t lp) { return send_message(h, msg, wp, lp); }

/* There is no message queue here: a posted message reaches the window procedure at once. */
static int post_message(void *h, int msg, intptr_t wp, intptr_t lp)
{
    int ok = 1;
    if (h == HWND_BROADCAST) send_message(h, msg, wp, lp);
    else if (h) deliver(h, msg, wp, lp, &ok);
    return ok;
}
EXPORT int PostMessageA(void *h, int msg, intptr_t wp, intptr_t lp) { return post_message(h, msg, wp, lp); }
EXPORT int PostMessage(void *h, int msg, intptr_t wp, intptr_t lp) { return post_message(h, msg, wp, lp); }
EXPORT int PostMessageW(void *h, int msg, intptr_t wp, intptr_t lp) { return post_message(h, msg, wp, lp); }

/* A top-level window by class and/or title (case-insensitive, either may be NULL). */
static void *find_window(const void *cls, const void *title, int wide)
{
    char *t = title ? (wide ? w2u(title) : strdup(title)) : NULL;
    pthread_mutex_lock(&lock);
    Class *c = cls ? find_class_ptr(cls, wide, NULL) : NULL;
    Wnd *found = NULL;
    if (!cls || c)
        for (Wnd *w = windows; w && !found; w = w->next) {
            if (!w->alive || w->parent) continue;
            if (cls && ci_cmp(w->cls->name, c->name) != 0) continue;
            if (t && ci_cmp(w->title, t) != 0) continue;
            found = w;
        }
    pthread_mutex_unlock(&lock);
    free(t);
    return found;
}
EXPORT void *FindWindowA(const char *cls, const char *title) { return find_window(cls, title, 0); }
EXPORT void *FindWindow(const char *cls, const char *title) { return find_window(cls, title, 0); }
EXPORT void *FindWindowW(const WCHAR16 *cls, const WCHAR16 *title) { return find_window(cls, title, 1); }

typedef int (*ENUMPROC)(void *hwnd, intptr_t lp);
EXPORT int EnumWindows(ENUMPROC cb, intptr_t lp)
{
    Wnd **all;
    int n = top_level(&all);
    for (int i = 0; i < n; i++) if (!cb(all[i], lp)) break;
    free(all);
    return 1;
}

static char *class_of(void *h)
{
    pthread_mutex_lock(&lock);
    Wnd *w = find_wnd(h);
    char *r = w ? strdup(w->cls->name) : NULL;
    pthread_mutex_unlock(&lock);
    if (!r) set_error(ERROR_INVALID_WINDOW_HANDLE);
    return r;
}
EXPORT int GetClassNameA(void *h, char *buf, int max)
{
    char *n = class_of(h);
    int r = n ? u2a(n, buf, max) : 0;
    free(n);
    return r;
}
EXPORT int GetClassName(void *h, char *buf, int max) { return GetClassNameA(h, buf, max); }
EXPORT int GetClassNameW(void *h, WCHAR16 *buf, int max)
{
    char *n = class_of(h);
    int r = n ? u2w(n, buf, max) : 0;
    free(n);
    return r;
}

/* The table's parent; a window the table does not hold has none here. */
EXPORT void *GetParent(void *h)
{
    pthread_mutex_lock(&lock);
    Wnd *w = find_wnd(h);
    void *p = w ? w->parent : NULL;
    pthread_mutex_unlock(&lock);
    if (!w) set_error(ERROR_INVALID_WINDOW_HANDLE);
    return p;
}

/* No key is down on this desktop. */
EXPORT short GetKeyState(int vk) { return 0; }

EXPORT int SetForegroundWindow(void *h) { return h != NULL; }
EXPORT void *SetActiveWindow(void *h) { return NULL; }   /* no window was active before */
EXPORT int SetWindowPos(void *h, void *after, int x, int y, int cx, int cy, unsigned flags) { return h != NULL; }

/* An icon or bitmap from a module's resources: the module's art is not here, so a blank one of
   the asked size (a libgdiplus bitmap, which Mono's Icon.FromHandle and Image.FromHbitmap read). */
EXPORT void *LoadImageA(void *inst, intptr_t id, int type, int cx, int cy, int flags)
{
    static int (*create)(int, int, int, int, void *, void **);
    static int (*startup)(uintptr_t *, const void *, void *);
    if (type != 0 && type != 1) { set_error(ERROR_RESOURCE_TYPE_NOT_FOUND); return NULL; }
    if (!create) {
        void *g = dlopen("libgdiplus.so.0", RTLD_LAZY);
        if (g) create = (int (*)(int, int, int, int, void *, void **))dlsym(g, "GdipCreateBitmapFromScan0");
        if (g) startup = (int (*)(uintptr_t *, const void *, void *))dlsym(g, "GdiplusStartup");
    }
    void *bmp = NULL;
    int w = cx > 0 ? cx : 32, h = cy > 0 ? cy : 32;
    int st = create ? create(w, h, 0, 0x26200A /* 32bppARGB */, NULL, &bmp) : -1;
    if (st == 18 /* GdiplusNotInitialized: System.Drawing not used yet */ && startup) {
        struct { uint32_t version; void *cb; int nothread, nocodecs; } in = {1, NULL, 0, 0};
        uintptr_t token;
        if (startup(&token, &in, NULL) == 0) st = create(w, h, 0, 0x26200A, NULL, &bmp);
    }
    if (st != 0) {
        set_error(ERROR_RESOURCE_TYPE_NOT_FOUND);
        return NULL;
    }
    return bmp;
}
EXPORT void *LoadImage(void *inst, intptr_t id, int type, int cx, int cy, int flags) { return LoadImageA(inst, id, type, cx, cy, flags); }

/* Frees an icon LoadImage made: its libgdiplus bitmap (Mono's Icon.FromHandle keeps a copy). */
EXPORT int DestroyIcon(void *icon)
{
    static int (*dispose)(void *);
    if (!icon) { set_error(ERROR_INVALID_PARAMETER); return 0; }
    if (!dispose) {
        void *g = dlopen("libgdiplus.so.0", RTLD_LAZY);
        if (g) dispose = (int (*)(void *))dlsym(g, "GdipDisposeImage");
    }
    return dispose && dispose(icon) == 0;
}

/* DDEML: instances, string handles and service names kept in this process. No other program's DDE
   reaches this desktop, so a conversation is made only with a server registered here. */
#define DMLERR_NO_ERROR 0
#define DMLERR_INVALIDPARAMETER 0x4006
#define XTYP_CONNECT 0x1062
#define DNS_REGISTER 1
#define DNS_UNREGISTER 2

typedef int32_t (*PFNCALLBACK)(int32_t type, int32_t fmt, int32_t hconv, int32_t hsz1, int32_t hsz2, void *hdata,
                               int32_t data1, int32_t data2);
typedef struct DdeName { int32_t hsz; struct DdeName *next; } DdeName;
typedef struct DdeInst { intptr_t id; PFNCALLBACK cb; DdeName *names; struct DdeInst *next; } DdeInst;
typedef struct DdeStr { char *s; int32_t hsz; int refs; struct DdeStr *next; } DdeStr;

static DdeInst *dde_insts;
static DdeStr *dde_strs;
static intptr_t dde_next_inst = 1;
static int32_t dde_next_hsz = 0xC000, dde_next_conv = 0x1000;

static DdeInst *dde_inst(intptr_t id)
{
    for (DdeInst *i = dde_insts; i; i = i->next) if (i->id == id) return i;
    return NULL;
}

EXPORT short DdeInitialize(intptr_t *pid, PFNCALLBACK cb, int32_t cmd, int32_t res)
{
    if (!pid || !cb || *pid) return DMLERR_INVALIDPARAMETER;   /* re-initialising is not done here */
    DdeInst *i = calloc(1, sizeof *i);
    pthread_mutex_lock(&lock);
    i->id = dde_next_inst++;
    i->cb = cb;
    i->next = dde_insts;
    dde_insts = i;
    pthread_mutex_unlock(&lock);
    *pid = i->id;
    return DMLERR_NO_ERROR;
}

/* The instance ends, and with it its registered names. */
EXPORT int DdeUninitialize(intptr_t id)
{
    pthread_mutex_lock(&lock);
    DdeInst *i = NULL;
    for (DdeInst **pi = &dde_insts; *pi; pi = &(*pi)->next)
        if ((*pi)->id == id) { i = *pi; *pi = i->next; break; }
    pthread_mutex_unlock(&lock);
    if (!i) return 0;
    while (i->names) { DdeName *n = i->names; i->names = n->next; free(n); }
    free(i);
    return 1;
}

/* String handles are shared by all instances, one per string (case-insensitive), counted. */
EXPORT int32_t DdeCreateStringHandle(intptr_t id, const char *s, int32_t codepage)
{
    pthread_mutex_lock(&lock);
    int32_t h = 0;
    if (dde_inst(id) && s) {
        DdeStr *d = dde_strs;
        while (d && (d->refs == 0 || ci_cmp(d->s, s) != 0)) d = d->next;
        if (!d) {
            d = calloc(1, sizeof *d);
            d->s = strdup(s);
            d->hsz = dde_next_hsz++;
            d->next = dde_strs;
            dde_strs = d;
        }
        d->refs++;
        h = d->hsz;
    }
    pthread_mutex_unlock(&lock);
    return h;
}

EXPORT int DdeFreeStringHandle(intptr_t id, int32_t hsz)
{
    pthread_mutex_lock(&lock);
    DdeStr *d = dde_strs;
    while (d && (d->hsz != hsz || d->refs == 0)) d = d->next;
    int ok = dde_inst(id) && d;
    if (ok) d->refs--;            /* the entry stays, so a freed handle is never reused */
    pthread_mutex_unlock(&lock);
    return ok;
}

/* Registers, or unregisters (hsz 0: all), the instance's service names. */
EXPORT intptr_t DdeNameService(intptr_t id, int32_t hsz, int32_t reserved, int32_t cmd)
{
    pthread_mutex_lock(&lock);
    DdeInst *i = dde_inst(id);
    intptr_t r = 0;
    if (i && (cmd & DNS_REGISTER) && hsz) {
        DdeName *n = calloc(1, sizeof *n);
        n->hsz = hsz;
        n->next = i->names;
        i->names = n;
        r = 1;
    } else if (i && (cmd & DNS_UNREGISTER)) {
        for (DdeName **pn = &i->names; *pn;)
            if (!hsz || (*pn)->hsz == hsz) { DdeName *n = *pn; *pn = n->next; free(n); }
            else pn = &(*pn)->next;
        r = 1;
    }
    pthread_mutex_unlock(&lock);
    return r;
}

/* A conversation with the first other instance that registered the service (hsz 0: any) and
   accepts XTYP_CONNECT (hsz1 topic, hsz2 service); 0 when none does. */
EXPORT int32_t DdeConnect(intptr_t id, int32_t service, int32_t topic, void *context)
{
    pthread_mutex_lock(&lock);
    int n = 0;
    for (DdeInst *i = dde_insts; i; i = i->next) n++;
    PFNCALLBACK *cbs = malloc(sizeof *cbs * (n + 1));
    int32_t *names = malloc(sizeof *names * (n + 1));
    n = 0;
    DdeInst *me = dde_inst(id);
    for (DdeInst *i = dde_insts; me && i; i = i->next)
        for (DdeName *nm = i->names; i != me && nm; nm = nm->next)
            if (!service || nm->hsz == service) { cbs[n] = i->cb; names[n++] = nm->hsz; break; }
    pthread_mutex_unlock(&lock);
    int32_t conv = 0;
    for (int k = 0; k < n && !conv; k++)
        if (cbs[k](XTYP_CONNECT, 0, 0, topic, names[k], NULL, 0, 0)) {
            pthread_mutex_lock(&lock);
            conv = dde_next_conv++;
            pthread_mutex_unlock(&lock);
        }
    free(cbs);
    free(names);
    return conv;
}

/* Data handles come only from clients' transactions, and no client sends any here. */
EXPORT int32_t DdeGetData(void *hdata, char *dst, int32_t max, int32_t off) { return 0; }
