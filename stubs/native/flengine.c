/* Stands in for the drawing engine flengine.dll / fleng32.dll: keeps per channel what the calls set and answers it
   back (windows, files, DXF layers/layouts/views/texts/inserts, config, status, commands, events, bitmaps); draws nothing. */
#define _GNU_SOURCE
#include "flengine.h"
#include "palette.h"
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <time.h>
#include <dlfcn.h>
#include <unistd.h>
#include <sys/stat.h>
#include <dirent.h>
#include <sys/mman.h>
#include <malloc.h>

Shared *G;
Chan *C;
__thread int g_wide;                       /* 1 while called through a ...W entry: StringBuilders are UTF-16 */

/* Mono loads each file name as its own copy of this library; every copy in a process finds the same state
   through an environment entry naming the process and the state's address. */
__attribute__((constructor)) static void shared_init(void)
{
    const char *e = getenv("FLENGINE_STATE"); unsigned long pid = 0; unsigned long long p = 0;
    if (e && sscanf(e, "%lu:%llx", &pid, &p) == 2 && pid == (unsigned long)getpid() && p) G = (Shared *)(uintptr_t)p;
    else {
        char b[64]; G = calloc(1, sizeof *G); pthread_mutex_init(&G->lock, NULL);
        snprintf(b, sizeof b, "%lu:%llx", (unsigned long)getpid(), (unsigned long long)(uintptr_t)G); setenv("FLENGINE_STATE", b, 1);
    }
    C = G->ch;
}

/* ---------- helpers ---------- */
Chan *ch_get(int ch) { return (ch >= 0 && ch < MAXCH) ? &C[ch] : NULL; }
const char *S(const char *s) { return s ? s : ""; }
char *xstrdup(const char *s) { return strdup(S(s)); }
void setstr(char **p, const char *s) { free(*p); *p = xstrdup(s); }

int put(void *buf, const char *s)
{
    s = S(s);
    int n = 0;
    if (!buf) return (int)strlen(s);
    if (!g_wide) {
        size_t l = strlen(s); if (l > 1023) l = 1023;
        memcpy(buf, s, l); ((char *)buf)[l] = 0; return (int)l;
    }
    uint16_t *o = buf; const unsigned char *p = (const unsigned char *)s;
    while (*p && n < 1022) {
        uint32_t cp; int k;
        if (*p < 0x80) { cp = *p; k = 1; }
        else if ((*p & 0xE0) == 0xC0) { cp = *p & 0x1F; k = 2; }
        else if ((*p & 0xF0) == 0xE0) { cp = *p & 0x0F; k = 3; }
        else { cp = *p & 0x07; k = 4; }
        for (int i = 1; i < k; i++) { if (!p[i]) { k = i; break; } cp = (cp << 6) | (p[i] & 0x3F); }
        p += k;
        if (cp >= 0x10000) { cp -= 0x10000; o[n++] = 0xD800 | (cp >> 10); o[n++] = 0xDC00 | (cp & 0x3FF); }
        else o[n++] = (uint16_t)cp;
    }
    o[n] = 0; return n;
}

/* Names are resolved without regard to case, as on Windows: each part of the path that does not exist as written
   takes the name of the entry of its folder that differs from it only in case. */
static void nocase(char *p)
{
    struct stat sb; char *q = p;
    if (!*p || stat(p, &sb) == 0) return;
    while (*q) {
        while (*q == '/') q++;
        if (!*q) return;
        char *e = strchr(q, '/'); if (e) *e = 0;
        int found = stat(p, &sb) == 0;
        if (!found) {
            char c0 = *q; *q = 0; DIR *d = opendir(q == p ? "." : p); *q = c0; struct dirent *de;
            while (d && !found && (de = readdir(d))) if (!strcasecmp(de->d_name, q)) { memcpy(q, de->d_name, strlen(q)); found = 1; }
            if (d) closedir(d);
        }
        if (e) *e = '/';
        if (!found || !e) return;
        q = e;
    }
}

void to_unix(char *dst, const char *src, size_t n)
{
    src = S(src);
    if (isalpha((unsigned char)src[0]) && src[1] == ':' && (src[2] == '\\' || src[2] == '/')) src += 2;
    size_t i = 0;
    for (; src[i] && i < n - 1; i++) dst[i] = src[i] == '\\' ? '/' : src[i];
    dst[i] = 0;
    nocase(dst);
}

int file_exists(const char *p) { char u[1024]; struct stat sb; to_unix(u, p, sizeof u); return u[0] && stat(u, &sb) == 0 && S_ISREG(sb.st_mode); }
static long file_size(const char *p) { char u[1024]; struct stat sb; to_unix(u, p, sizeof u); return stat(u, &sb) == 0 ? (long)sb.st_size : -1; }

/* A drawing named by an ftp://[user[:password]@]host[:port]/path address is fetched, through the wininet
   stand-in beside this library, into a local copy under $TMPDIR that the calls then read. */
static void unescape(char *s) { char *o = s; for (; *s; s++) { unsigned v; if (*s == '%' && sscanf(s + 1, "%2x", &v) == 1) { *o++ = (char)v; s += 2; } else *o++ = *s; } *o = 0; }
static const char *local_of(const char *name, char *out, size_t n)
{
    if (strncasecmp(S(name), "ftp://", 6)) return name;
    char auth[512] = "", host[256] = "", path[1024] = "/", user[256] = "", pass[256] = "";
    const char *a = name + 6, *sl = strchr(a, '/'), *at;
    if (sl) snprintf(path, sizeof path, "%s", sl); else sl = a + strlen(a);
    snprintf(auth, sizeof auth, "%.*s", (int)(sl - a), a);
    at = strrchr(auth, '@');
    if (at) { sscanf(auth, "%255[^:@]:%255[^@]", user, pass); snprintf(host, sizeof host, "%s", at + 1); } else snprintf(host, sizeof host, "%s", auth);
    int port = 0; char *colon = strchr(host, ':'); if (colon) { *colon = 0; port = atoi(colon + 1); }
    unescape(user); unescape(pass); unescape(path);
    const char *tmp = getenv("TMPDIR"); char dir[1024];
    snprintf(dir, sizeof dir, "%s/flengine-ftp-%d", tmp && *tmp ? tmp : "/tmp", (int)getpid()); mkdir(dir, 0700);
    snprintf(out, n, "%s/%s", dir, strrchr(path, '/') + 1); unlink(out);
    Dl_info di; void *w = NULL;
    if (dladdr((void *)local_of, &di) && di.dli_fname) {
        char lib[1024]; snprintf(lib, sizeof lib, "%s", di.dli_fname); char *e = strrchr(lib, '/');
        snprintf(e ? e + 1 : lib, sizeof lib - (e ? (size_t)(e + 1 - lib) : 0), "libwininet.so"); w = dlopen(lib, RTLD_NOW);
    }
    if (!w) return out;
    intptr_t (*iopen)(const char *, int, const char *, const char *, int) = dlsym(w, "InternetOpenA");
    intptr_t (*iconn)(intptr_t, const char *, int, const char *, const char *, int, int, intptr_t) = dlsym(w, "InternetConnectA");
    int (*iget)(intptr_t, const char *, const char *, int, int, int, intptr_t) = dlsym(w, "FtpGetFileA");
    int (*iclose)(intptr_t) = dlsym(w, "InternetCloseHandle");
    intptr_t hs = iopen("flengine", 0, NULL, NULL, 0), hc = hs ? iconn(hs, host, port, user, pass, 1, 0, 0) : 0;
    if (hc) { iget(hc, path, out, 0, 0, 0, 0); iclose(hc); }
    if (hs) iclose(hs);
    return out;
}

void now_str(char *buf, size_t n) { time_t t = time(NULL); strftime(buf, n, "%Y-%m-%d %H:%M:%S", localtime(&t)); }

void raise_ev(int ch, int ev, intptr_t data)
{
    Chan *c = ch_get(ch);
    if (c && c->evcb) { int o = g_wide; g_wide = 0; c->evcb(ch, ev, data); g_wide = o; }   /* the handler may call plain entries */
}

uint32_t pal_argb(int i)
{
    if (i < 0 || i > 255) i = 7;
    return 0xFF000000u | (FL_PALETTE[i][0] << 16) | (FL_PALETTE[i][1] << 8) | FL_PALETTE[i][2];
}

/* "R,G,B", "#RRGGBB", a palette index (0-255) or a Windows COLORREF number */
uint32_t parse_color(const char *s, uint32_t dflt)
{
    int r, g, b; unsigned v;
    s = S(s); while (*s == ' ') s++;
    if (!*s) return dflt;
    if (sscanf(s, "%d,%d,%d", &r, &g, &b) == 3) return 0xFF000000u | ((r & 255) << 16) | ((g & 255) << 8) | (b & 255);
    if (*s == '#' && sscanf(s + 1, "%x", &v) == 1) return 0xFF000000u | (v & 0xFFFFFF);
    long l = strtol(s, NULL, 10);
    if (l >= 0 && l <= 255) return pal_argb((int)l);
    v = (unsigned)l; return 0xFF000000u | ((v & 255) << 16) | (v & 0xFF00) | ((v >> 16) & 255);
}

/* ---------- bitmaps through libgdiplus (an HBITMAP under Mono is a GpBitmap*) ---------- */
static void *gdip;
static int (*pCreate)(int, int, int, int, void *, void **);
static int (*pCtx)(void *, void **);
static int (*pClear)(void *, uint32_t);
static int (*pDelG)(void *);
static int (*pEncSize)(unsigned *, unsigned *);
static int (*pEnc)(unsigned, unsigned, void *);
static int (*pSave)(void *, const uint16_t *, const void *, void *);

static int gdip_load(void)
{
    if (gdip) return 1;
    void *h = dlopen("libgdiplus.so.0", RTLD_NOW); if (!h) h = dlopen("libgdiplus.so", RTLD_NOW);
    if (!h) return 0;
    struct { uint32_t ver; void *cb; int sbt, sec; } in = { 1, NULL, 0, 0 }; uintptr_t tok;
    int (*start)(uintptr_t *, void *, void *) = dlsym(h, "GdiplusStartup");
    if (start) start(&tok, &in, NULL);
    pCreate = dlsym(h, "GdipCreateBitmapFromScan0"); pCtx = dlsym(h, "GdipGetImageGraphicsContext");
    pClear = dlsym(h, "GdipGraphicsClear"); pDelG = dlsym(h, "GdipDeleteGraphics");
    pEncSize = dlsym(h, "GdipGetImageEncodersSize"); pEnc = dlsym(h, "GdipGetImageEncoders");
    pSave = dlsym(h, "GdipSaveImageToFile");
    gdip = h; return pCreate != NULL;
}

intptr_t blank_bitmap(int w, int h, uint32_t argb)
{
    void *bmp = NULL, *g = NULL;
    if (w <= 0) w = 1; if (h <= 0) h = 1;
    if (!gdip_load() || pCreate(w, h, 0, 0x26200A, NULL, &bmp) != 0) return 0;
    if (pCtx(bmp, &g) == 0) { pClear(g, argb); pDelG(g); }
    return (intptr_t)bmp;
}

int save_bitmap(intptr_t bmp, const char *path)
{
    char u[1024], mime[32] = "image/png"; to_unix(u, path, sizeof u);
    const char *e = strrchr(u, '.');
    if (e) {
        if (!strcasecmp(e, ".bmp")) strcpy(mime, "image/bmp");
        else if (!strcasecmp(e, ".jpg") || !strcasecmp(e, ".jpeg")) strcpy(mime, "image/jpeg");
        else if (!strcasecmp(e, ".gif")) strcpy(mime, "image/gif");
        else if (!strcasecmp(e, ".tif") || !strcasecmp(e, ".tiff")) strcpy(mime, "image/tiff");
    }
    unsigned num = 0, size = 0;
    if (!bmp || !gdip_load() || !pEncSize || pEncSize(&num, &size) != 0 || !size) return 0;
    struct Codec { unsigned char clsid[16], fmt[16]; const uint16_t *name, *dll, *desc, *ext, *mime; uint32_t flags, ver, sigc, sigs; const void *pat, *mask; };
    struct Codec *cs = malloc(size); int ok = 0;
    if (pEnc(num, size, cs) == 0)
        for (unsigned i = 0; i < num && !ok; i++) {
            char m[32]; int k = 0; for (; cs[i].mime && cs[i].mime[k] && k < 31; k++) m[k] = (char)cs[i].mime[k]; m[k] = 0;
            if (!strcmp(m, mime)) {
                uint16_t wp[1024]; int n = 0; for (; u[n] && n < 1023; n++) wp[n] = (unsigned char)u[n]; wp[n] = 0;
                ok = pSave((void *)bmp, wp, cs[i].clsid, NULL) == 0;
            }
        }
    free(cs); return ok;
}

/* ---------- DXF reading (plain group-code pairs) ---------- */
void dwg_free(Dwg *d)
{
    for (int i = 0; i < d->nents; i++) {
        free(d->ents[i].text);
        for (int j = 0; j < d->ents[i].nattr; j++) { free(d->ents[i].attrs[j].tag); free(d->ents[i].attrs[j].val); }
        free(d->ents[i].attrs);
    }
    free(d->ents); free(d->layers); free(d->layouts); free(d->views); free(d->blocks); free(d->rasters);
    memset(d, 0, sizeof *d);
}

static char *trim(char *s) { while (isspace((unsigned char)*s)) s++; char *e = s + strlen(s); while (e > s && isspace((unsigned char)e[-1])) *--e = 0; return s; }
#define GROW(arr, n) (arr = realloc(arr, sizeof *arr * ((n) + 1)), memset(&arr[n], 0, sizeof *arr), &arr[(n)++])

static void ext_add(Dwg *d, double x, double y)
{
    if (!d->hasext) { d->ex1 = d->ex2 = x; d->ey1 = d->ey2 = y; d->hasext = 2; return; }
    if (d->hasext != 2) return;                    /* header extents win */
    if (x < d->ex1) d->ex1 = x; if (x > d->ex2) d->ex2 = x;
    if (y < d->ey1) d->ey1 = y; if (y > d->ey2) d->ey2 = y;
}

static void blk_ext(DBlock *b, double x, double y)
{
    if (!b->hasext) { b->x1 = b->x2 = x; b->y1 = b->y2 = y; b->hasext = 1; return; }
    if (x < b->x1) b->x1 = x; if (x > b->x2) b->x2 = x;
    if (y < b->y1) b->y1 = y; if (y > b->y2) b->y2 = y;
}

int dwg_parse(const char *path, Dwg *d)
{
    char u[1024], a[4096], b[4096]; to_unix(u, path, sizeof u);
    memset(d, 0, sizeof *d);
    FILE *f = fopen(u, "r"); if (!f) return 0;
    char sect[32] = "", hvar[64] = "";
    int in_block = 0; DEnt *ent = NULL; Attr *attr = NULL; DLayer *lay = NULL; DView *vw = NULL; DBlock *blk = NULL;
    char obj[32] = ""; int layout_obj = 0, imagedef = 0;
    double hx = 0, bx = 0; int hx_set = 0;
    while (fgets(a, sizeof a, f) && fgets(b, sizeof b, f)) {
        int code = atoi(trim(a)); char *v = trim(b);
        if (code == 0) {
            ent = NULL; attr = NULL; lay = NULL; vw = NULL; layout_obj = 0; imagedef = 0;
            snprintf(obj, sizeof obj, "%s", v);
            if (!strcmp(v, "SECTION") || !strcmp(v, "ENDSEC")) { sect[0] = 0; continue; }
            if (!strcmp(sect, "TABLES")) {
                if (!strcmp(v, "LAYER")) { lay = GROW(d->layers, d->nlayers); lay->on = 1; lay->color = 7; }
                else if (!strcmp(v, "VIEW")) vw = GROW(d->views, d->nviews);
            } else if (!strcmp(sect, "BLOCKS")) {
                if (!strcmp(v, "BLOCK")) { blk = GROW(d->blocks, d->nblocks); in_block = 1; }
                else if (!strcmp(v, "ENDBLK")) { blk = NULL; in_block = 0; }
            } else if (!strcmp(sect, "ENTITIES")) {
                if (!strcmp(v, "ATTRIB") && d->nents && !strcmp(d->ents[d->nents - 1].type, "INSERT")) {
                    DEnt *ins = &d->ents[d->nents - 1]; attr = GROW(ins->attrs, ins->nattr);
                    attr->tag = xstrdup(""); attr->val = xstrdup("");
                } else if (strcmp(v, "SEQEND") && strcmp(v, "EOF")) {
                    ent = GROW(d->ents, d->nents); snprintf(ent->type, sizeof ent->type, "%s", v);
                    strcpy(ent->layer, "0"); ent->text = xstrdup("");
                }
            } else if (!strcmp(sect, "OBJECTS")) {
                layout_obj = !strcmp(v, "LAYOUT"); imagedef = !strcmp(v, "IMAGEDEF");
            }
            continue;
        }
        if (code == 2 && !sect[0] && !strcmp(obj, "SECTION")) {
            snprintf(sect, sizeof sect, "%s", v);
            if (!strcmp(sect, "ENTITIES") && d->hasext != 1) d->hasext = 0;   /* no usable header extents */
            continue;
        }
        if (!strcmp(sect, "HEADER")) {
            if (code == 9) { snprintf(hvar, sizeof hvar, "%s", v); hx_set = 0; }
            else if (code == 10) { hx = atof(v); hx_set = 1; }
            else if (code == 20 && hx_set) {
                double y = atof(v);
                if (!strcmp(hvar, "$EXTMIN")) { d->ex1 = hx; d->ey1 = y; d->hasext |= 4; }
                if (!strcmp(hvar, "$EXTMAX")) { d->ex2 = hx; d->ey2 = y; d->hasext |= 8; }
                if ((d->hasext & 12) == 12 && d->ex2 > d->ex1 && d->ey2 > d->ey1) d->hasext = 1;
            }
        } else if (lay) {
            if (code == 2) snprintf(lay->name, sizeof lay->name, "%s", v);
            else if (code == 62) { int c = atoi(v); lay->on = c >= 0; lay->color = abs(c); }
            else if (code == 70) lay->frozen = atoi(v) & 1;
        } else if (vw) {
            if (code == 2) snprintf(vw->name, sizeof vw->name, "%s", v);
            else if (code == 10) vw->cx = atof(v); else if (code == 20) vw->cy = atof(v);
            else if (code == 40) vw->h = atof(v); else if (code == 41) vw->w = atof(v);
        } else if (blk && in_block && !strcmp(obj, "BLOCK")) {
            if (code == 2 && !blk->name[0]) snprintf(blk->name, sizeof blk->name, "%s", v);
            else if (code == 1) snprintf(blk->path, sizeof blk->path, "%s", v);
            else if (code == 70) blk->flags = atoi(v);
        } else if (blk && in_block) {                 /* the block's entities: its extents */
            if (code == 10 || code == 11) bx = atof(v); else if (code == 20 || code == 21) blk_ext(blk, bx, atof(v));
        } else if (attr) {
            if (code == 2) setstr(&attr->tag, v); else if (code == 1) setstr(&attr->val, v);
        } else if (ent) {
            if (code == 8) snprintf(ent->layer, sizeof ent->layer, "%s", v);
            else if (code == 5) snprintf(ent->handle, sizeof ent->handle, "%s", v);
            else if (code == 2 && !strcmp(ent->type, "INSERT")) snprintf(ent->block, sizeof ent->block, "%s", v);
            else if (code == 1 || code == 3) {        /* MTEXT: 3 chunks then 1 */
                size_t l = strlen(ent->text); ent->text = realloc(ent->text, l + strlen(v) + 1); strcpy(ent->text + l, v);
            }
            else if (code == 10) ent->x = atof(v);
            else if (code == 20) { ent->y = atof(v); ext_add(d, ent->x, ent->y); }
            else if (code == 11 || code == 21) { static double x11; if (code == 11) x11 = atof(v); else ext_add(d, x11, atof(v)); }
        } else if (layout_obj && code == 1) {
            snprintf(GROW(d->layouts, d->nlayouts)[0], 128, "%s", v);
        } else if (imagedef && code == 1) {
            snprintf(GROW(d->rasters, d->nrasters)[0], 512, "%s", v);
        }
    }
    fclose(f);
    /* layouts: "Model" first */
    int hasmodel = 0;
    for (int i = 0; i < d->nlayouts; i++) if (!strcasecmp(d->layouts[i], "Model")) {
        hasmodel = 1; char t[128]; memcpy(t, d->layouts[i], 128); memmove(&d->layouts[1], &d->layouts[0], 128 * i); memcpy(d->layouts[0], t, 128);
    }
    if (!hasmodel) { GROW(d->layouts, d->nlayouts); memmove(&d->layouts[1], &d->layouts[0], 128 * (d->nlayouts - 1)); strcpy(d->layouts[0], "Model"); }
    if (!d->hasext || d->ex2 <= d->ex1 || d->ey2 <= d->ey1) {
        if (d->hasext && d->ex2 >= d->ex1 && d->ey2 >= d->ey1) { d->ex1 -= 1; d->ey1 -= 1; d->ex2 += 1; d->ey2 += 1; }
        else { d->ex1 = 0; d->ey1 = 0; d->ex2 = 100; d->ey2 = 100; }
    }
    return 1;
}

/* ---------- file types ---------- */
static const struct { const char *ext; int t; } FT[] = {
    {"dwg",1},{"dgn",2},{"ckd",3},{"prt",3},{"mi",4},{"dxf",5},{"sld",6},{"dwf",7},{"dwfx",7},{"plt",8},{"hpg",8},{"hpgl",8},{"hp",8},
    {"cgm",9},{"mtf",10},{"tif",11},{"tiff",11},{"cg4",12},{"cal",12},{"cals",12},{"cit",13},{"rle",13},{"gtx",14},{"bmp",15},
    {"gif",16},{"pcx",17},{"jpg",18},{"jpeg",18},{"red",19},{"fll",20},{"rlc",22},{"tga",25},{"wmf",26},{"emf",26},{"png",27},
    {"idw",28},{"slddrw",29},{"c4",30},{NULL,0}};

static int ftype_of(const char *name)
{
    const char *e = strrchr(S(name), '.'); if (!e || strchr(e, '/') || strchr(e, '\\')) return 0;
    for (int i = 0; FT[i].ext; i++) if (!strcasecmp(e + 1, FT[i].ext)) return FT[i].t;
    return 0;
}
static int is_raster(int t) { return t >= 11 && t != 19 && t != 20 && t != 26 && t != 28 && t != 29; }

EXPORT int IdentifyFileType(const char *FileName)
{
    char lb[1024]; FileName = local_of(FileName, lb, sizeof lb);
    long sz = file_size(FileName);
    if (sz < 0) return 0;
    if (sz == 0) return -1;
    int t = ftype_of(FileName);
    if (t == 5) {                                   /* binary DXF */
        char u[1024], h[22] = ""; to_unix(u, FileName, sizeof u); FILE *f = fopen(u, "rb");
        if (f) { size_t n = fread(h, 1, 21, f); h[n] = 0; fclose(f); if (!strncmp(h, "AutoCAD Binary DXF", 18)) t = 21; }
    }
    return t;
}

static uint32_t bg_argb(Chan *c) { return c->bg64 ? parse_color(c->cfgstr[64], 0xFFFFFFFF) : pal_argb(c->cfgflag[2]); }

/* ---------- windows ---------- */
static void view_set(Chan *c, double x1, double y1, double x2, double y2, int push)
{
    if (push && c->nzs < 32) { c->zs[c->nzs][0] = c->vx1; c->zs[c->nzs][1] = c->vy1; c->zs[c->nzs][2] = c->vx2; c->zs[c->nzs][3] = c->vy2; c->nzs++; }
    c->vx1 = x1 < x2 ? x1 : x2; c->vx2 = x1 < x2 ? x2 : x1; c->vy1 = y1 < y2 ? y1 : y2; c->vy2 = y1 < y2 ? y2 : y1;
    if (push) raise_ev((int)(c - C), 5, 0);            /* a change of view is drawn: its event as after a draw */
}
static void zoom(Chan *c, double f)
{
    double cx = (c->vx1 + c->vx2) / 2, cy = (c->vy1 + c->vy2) / 2, hw = (c->vx2 - c->vx1) / 2 * f, hh = (c->vy2 - c->vy1) / 2 * f;
    view_set(c, cx - hw, cy - hh, cx + hw, cy + hh, 1);
}

static void cfg_defaults(Chan *c)
{
    for (int i = 0; i < NCFG; i++) { c->cfgflag[i] = 0; setstr(&c->cfgstr[i], ""); }
    setstr(&c->cfgstr[64], "255,255,255"); c->bg64 = 1;
    c->cfgflag[1] = 1; c->cfgflag[2] = 7; c->cfgflag[8] = 20; c->cfgflag[22] = 1; c->cfgflag[41] = 1; c->cfgflag[50] = 1; c->cfgflag[40] = 1;
}

EXPORT intptr_t OpenDwgWindow(intptr_t hParent, int Channel, int Xpos, int Ypos, int Width, int Height)
{
    Chan *c = ch_get(Channel);
    if (!c || Channel < 1) return 0;
    if (c->open) return 2;
    for (int i = 0; i < NPROP; i++) free(c->defprop[i]);
    memset(c->st, 0, sizeof c->st);
    c->open = 1; c->hparent = hParent; c->x = Xpos; c->y = Ypos; c->w = Width; c->h = Height;
    c->file[0] = 0; c->ftype = 0; c->page = 1; c->nzs = 0; strcpy(c->layout, "Model");
    c->evcb = NULL; c->coordcb = NULL; c->tool = 0; c->find_link_mode = 0;
    cfg_defaults(c);
    memset(c->defprop, 0, sizeof c->defprop);
    red_reset(c);
    view_set(c, 0, 0, 100, 100, 0);
    return 0x10000 + Channel;
}

EXPORT int CloseDwgWindow(int Channel)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    pthread_mutex_lock(&G->lock);
    if (c->busy) { c->closing = 1; pthread_mutex_unlock(&G->lock); return 1; }   /* closed when its draw ends */
    dwg_free(&c->d); red_reset(c);
    c->open = 0; c->closing = 0; c->file[0] = 0; c->evcb = NULL; c->coordcb = NULL;
    pthread_mutex_unlock(&G->lock);
    return 1;
}

EXPORT int DwgWindowSize(int Channel, int X1, int Y1, int Width, int Height)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    c->x = X1; c->y = Y1; c->w = Width; c->h = Height; return 1;
}

EXPORT int GetWindowCoords(int Channel, double *X1, double *Y1, double *X2, double *Y2)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    if (X1) *X1 = c->vx1; if (Y1) *Y1 = c->vy1; if (X2) *X2 = c->vx2; if (Y2) *Y2 = c->vy2;
    return 1;
}

EXPORT int ZoomToRect(int Channel, double X1, double Y1, double X2, double Y2)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    view_set(c, X1, Y1, X2, Y2, 1); return 1;
}

EXPORT int StopDrawing(int Channel) { Chan *c = ch_get(Channel); if (!c || !c->open) return 0; c->st[42] = 0; return 1; }

/* ---------- files ---------- */
static int draw_now(int Channel, const char *FileName, int temp);
/* a draw keeps its channel busy (status 100 answers 0); a close asked meanwhile is done when the draw ends */
static int draw_file(int Channel, const char *FileName, int temp)
{
    Chan *c = ch_get(Channel); if (!c) return -1;
    pthread_mutex_lock(&G->lock); int open = c->open && !c->closing; if (open) c->busy++; pthread_mutex_unlock(&G->lock);
    if (!open) return -1;
    int r = draw_now(Channel, FileName, temp);
    pthread_mutex_lock(&G->lock); int close = !--c->busy && c->closing; pthread_mutex_unlock(&G->lock);
    if (close) CloseDwgWindow(Channel);
    return r;
}
static int draw_now(int Channel, const char *FileName, int temp)
{
    Chan *c = ch_get(Channel);
    if (!FileName || !*FileName) {            /* draws the window with no file */
        dwg_free(&c->d); red_reset(c); c->file[0] = 0; c->ftype = 0; view_set(c, 0, 0, 100, 100, 0); c->nzs = 0;
        return 0;
    }
    char lb[1024]; const char *local = local_of(FileName, lb, sizeof lb);
    if (!file_exists(local)) return -2;
    dwg_free(&c->d); red_reset(c);
    snprintf(c->file, sizeof c->file, "%s", FileName);
    c->ftype = IdentifyFileType(local); c->temp = temp; c->page = 1; strcpy(c->layout, "Model");
    if (c->ftype == 5 && dwg_parse(local, &c->d)) { }
    else { c->d.layouts = calloc(1, 128); strcpy(c->d.layouts[0], "Model"); c->d.nlayouts = 1; c->d.ex1 = 0; c->d.ey1 = 0; c->d.ex2 = 100; c->d.ey2 = 100; }
    c->nzs = 0; view_set(c, c->d.ex1, c->d.ey1, c->d.ex2, c->d.ey2, 0);
    c->ent_cur = c->txt_cur = c->ins_cur = -1; c->attr_cur = -1;
    /* master redline file of this drawing, the first redline reference */
    RRef *r = GROW(c->refs, c->nrefs); char base[1024]; snprintf(base, sizeof base, "%s", FileName);
    char *dot = strrchr(base, '.'); if (dot && !strchr(dot, '\\') && !strchr(dot, '/')) *dot = 0;
    snprintf(r->file, sizeof r->file, "%s.red", base); r->on = 1; r->current = 1;
    if (!temp && c->nhist < 64) { snprintf(GROW(c->hist, c->nhist)[0], 512, "%s", FileName); }
    c->st[42] = 0;
    raise_ev(Channel, 5, 0);
    raise_ev(Channel, 30, 0);
    return 0;
}
EXPORT int DrawDwgFile(int Channel, const char *FileName) { return draw_file(Channel, FileName, 0); }
EXPORT int DrawThisTempFile(int Channel, const char *FileName) { return draw_file(Channel, FileName, 1); }

EXPORT int GetDwgName(int Channel, void *FileName)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) { put(FileName, ""); return 0; }
    put(FileName, c->file); return c->file[0] ? 1 : 0;
}

EXPORT int CompareFiles(int CompareChannel, int Channel1, int Channel2, int Color1, int Color2, int UseDialog)
{
    Chan *a = ch_get(Channel1), *b = ch_get(Channel2), *c = ch_get(CompareChannel);
    if (UseDialog) {      /* the dialog is plain: it takes the first two open channels, other than the compare one, with a drawing */
        a = b = NULL;
        for (int i = 0; i < MAXCH && !b; i++)
            if (i != CompareChannel && C[i].open && C[i].file[0]) { if (a) b = &C[i]; else a = &C[i]; }
        if (!b) return 3;
        if (a->d.ex1 != b->d.ex1 || a->d.ey1 != b->d.ey1 || a->d.ex2 != b->d.ex2 || a->d.ey2 != b->d.ey2) return 5;
    }
    if (!a || !b || !c || !a->file[0] || !b->file[0]) return 0;
    if (draw_file(CompareChannel, a->file, 1) != 0) return 0;
    c->st[46] = 1; return 1;
}

EXPORT int SetPageNumber(int Channel, int PageNumber)
{
    Chan *c = ch_get(Channel); if (!c || !c->open || PageNumber < 1 || PageNumber > 1) return 0;
    c->page = PageNumber; return 1;
}

/* ---------- config and status ---------- */
static char *stamps[MAXCH][7];             /* config 66: the print stamps, slots 1 to 6 */
EXPORT int SetFLConfig(int Channel, int IndexNo, int FlagNo, const char *StrVal)
{
    Chan *c = ch_get(Channel); if (!c || IndexNo < 0 || IndexNo >= NCFG) return 0;
    if (!c->cfgstr[IndexNo]) cfg_defaults(c);
    if (IndexNo == 66) { if (FlagNo < 1 || FlagNo > 6) return 0; setstr(&stamps[Channel][FlagNo], StrVal); return 1; }   /* print stamp per slot */
    int same = !strcmp(c->cfgstr[IndexNo], S(StrVal)) && c->cfgflag[IndexNo] == FlagNo;
    c->cfgflag[IndexNo] = FlagNo; setstr(&c->cfgstr[IndexNo], StrVal);
    if (IndexNo == 2) c->bg64 = 0;
    if (IndexNo == 64) c->bg64 = 1;
    if (IndexNo == 45 && StrVal && *StrVal)            /* restore a saved layer configuration */
        for (int i = 0; i < c->nlcfgs; i++) if (!strcmp(c->lcfgs[i].name, StrVal))
            for (int j = 0; j < c->d.nlayers && c->lcfgs[i].vis[j]; j++) c->d.layers[j].on = c->lcfgs[i].vis[j] == '1';
    if ((IndexNo == 27 || IndexNo == 28) && !same) raise_ev(Channel, 52, 0);
    return 1;
}

EXPORT int GetFLConfig(int Channel, int Index, int *Flag, void *StringVal)
{
    Chan *c = ch_get(Channel);
    if (!c || Index < 0 || Index >= NCFG) { if (Flag) *Flag = 0; put(StringVal, ""); return 0; }
    if (!c->cfgstr[Index]) cfg_defaults(c);
    if (Index == 66) { int k = Flag ? *Flag : 0; put(StringVal, k >= 1 && k <= 6 ? stamps[Channel][k] : ""); return 1; }   /* the slot's stamp; Flag unchanged */
    if (Flag) *Flag = c->cfgflag[Index];
    put(StringVal, c->cfgstr[Index]); return 1;
}

EXPORT int GetFLConfigNull(int Channel, int Index, int Flag, int Reserved)
{
    Chan *c = ch_get(Channel); if (!c || Index < 0 || Index >= NCFG) return 0;
    if (!c->cfgstr[Index]) cfg_defaults(c);
    if (Index == 66) return Flag >= 1 && Flag <= 6 ? (int)strlen(S(stamps[Channel][Flag])) : 0;   /* length of the slot's stamp */
    return c->cfgflag[Index];
}

EXPORT int GetFLStatus(int Channel, int Tag)
{
    Chan *c = ch_get(Channel);
    if (!c || !c->open) return 0;
    int loaded = c->file[0] != 0, vec = loaded && !is_raster(c->ftype);
    switch (Tag) {
    case 1: return c->st[1];                          /* redline on */
    case 2: return c->st[2];                          /* linking on */
    case 3: return c->cfgflag[37] ? 1 : 0;            /* scroll bars */
    case 4: return c->cfgflag[1];
    case 5: return c->cfgflag[2];
    case 6: return c->cfgflag[3];
    case 7: return c->cfgflag[22];
    case 9: return c->cfgflag[52];
    case 11: return c->cfgflag[5];
    case 12: return c->cfgflag[6];
    case 13: return c->cfgflag[7];
    case 14: return c->cfgflag[8];
    case 16: return loaded && (c->ftype == 1 || c->ftype == 5 || c->ftype == 21);
    case 17: case 18: case 19: case 20: case 21: case 22: case 36: case 39: case 81: return vec;
    case 26: case 56: case 57: case 49: case 50: case 51: case 52: case 60: return loaded;
    case 27: return c->nzs > 0;
    case 28: return c->nhist > 1;
    case 35: return c->cfgflag[39] ? 1 : 0;
    case 42: return 0;                                 /* done drawing */
    case 43: for (int i = 0; i < c->nrefs; i++) if (c->refs[i].current) return file_exists(c->refs[i].file) || c->nre > 0; return c->nre > 0;
    case 44: return c->nlinks > 0;
    case 45: return c->st[45];
    case 47: return loaded ? (is_raster(c->ftype) ? 2 : 1) : 0;   /* image type: 0 none, 1 vector, 2 raster */
    case 58: return loaded ? c->page : 0;
    case 80: return loaded && strcasecmp(c->layout, "Model") != 0;
    case 86: return loaded ? 1 : 0;                    /* total pages */
    case 87: return c->cfgflag[41];
    case 89: return c->st[89];                         /* selection mode */
    case 90: return c->tool;                           /* drawing tool state: 0 none, see DRAW */
    case 91: return c->cfgflag[42];
    case 92: return c->cfgflag[43];
    case 93: return loaded ? c->d.nlayouts : 0;
    case 95: return c->cfgflag[44];
    case 97: return loaded && c->d.nlayouts > 1;
    case 98: if (!loaded) return 0; if (c->ftype == 1 || c->ftype == 5 || c->ftype == 21) return 1;
             if (c->ftype == 7) return 7; if (c->ftype == 19) return 6; return c->ftype;
    case 100: return !c->busy;                         /* channel ok: open and not drawing */
    case 101: return c->cfgflag[53];
    case 102: return loaded;                           /* a file is loaded */
    case 105: return c->cfgflag[21];
    case 107: return loaded;                           /* can rotate */
    case 106: return c->cfgflag[50];
    default: return (Tag >= 0 && Tag < NSTAT) ? c->st[Tag] : 0;
    }
}

EXPORT int GetBuildType(void) { return 1; }           /* single-user build */

/* commands that switch a status value: command, status, value */
static const int CMDST[][3] = {
    {203,31,1},{204,31,0},{205,33,1},{206,33,0},{207,32,1},{208,32,0},{392,41,1},{393,41,0},{138,30,1},{227,30,0},
    {463,79,1},{464,79,0},{461,78,1},{462,78,0},{175,48,1},{176,48,0},{164,40,0},{165,40,1},{215,89,1},{216,89,0},
    {217,89,1},{218,89,0},{719,10,1},{720,10,0},{148,-1,0},{0,0,0}};
/* commands that switch a config value: command, config, value */
static const int CMDCFG[][3] = {{125,37,1},{169,37,0},{200,39,1},{201,39,0},{717,53,1},{718,53,0},{721,52,1},{722,52,0},{0,0,0}};
/* redline drawing commands, the entity type each adds and the drawing tool state (status 90) it leaves */
static const struct { int cmd; const char *type; int tool; } DRAW[] = {
    {94,"LINE",5},{95,"BOX",8},{96,"CIRCLE",25},{99,"NOTE",13},{98,"SKETCH",5},{118,"ARC",31},{213,"ARC",31},{214,"ARC",31},
    {119,"PLINE",32},{120,"CLOUD",8},{209,"STICKY NOTE",3},{73,"LEADER",32},{0,NULL,0}};

int red_delete_selected(Chan *c);
int red_create_symbol(int Channel);
int link_add(Chan *c, const char *url, const char *caption, double th, int color, int hide, int pline);

EXPORT int SendFLCommand(int Channel, int Param1, int Param2)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    c->st[0] = Param1;                                  /* the last command */
    for (int i = 0; CMDST[i][0]; i++) if (CMDST[i][0] == Param1 && CMDST[i][1] >= 0) { c->st[CMDST[i][1]] = CMDST[i][2]; return 1; }
    for (int i = 0; CMDCFG[i][0]; i++) if (CMDCFG[i][0] == Param1) { c->cfgflag[CMDCFG[i][1]] = CMDCFG[i][2]; return 1; }
    for (int i = 0; DRAW[i].type; i++) if (DRAW[i].cmd == Param1) {
        if (!c->file[0]) return 0;
        c->tool = DRAW[i].tool;
        if (!c->st[1]) { c->st[1] = 1; raise_ev(Channel, 22, 0); }           /* drawing turns redlining on */
        red_add_entity(c, DRAW[i].type, NULL, NULL);
        if (c->coordcb) { int o = g_wide; g_wide = 0; c->coordcb(Channel, c->re[c->nre - 1].x1, c->re[c->nre - 1].y1); g_wide = o; }
        raise_ev(Channel, 38, 0); raise_ev(Channel, 27, 0);
        return 1;
    }
    switch (Param1) {
    case 92: c->st[1] = 1; raise_ev(Channel, 22, 0); return 1;             /* redline on */
    case 161: c->st[1] = 0; c->tool = 0; raise_ev(Channel, 22, 0); return 1; /* redline off */
    case 110: c->st[2] = 1; raise_ev(Channel, 21, 0); return 1;            /* linking on */
    case 162: c->st[2] = 0; raise_ev(Channel, 21, 0); return 1;            /* linking off */
    case 10: view_set(c, c->d.ex1, c->d.ey1, c->d.ex2, c->d.ey2, 1); if (!c->file[0]) view_set(c, 0, 0, 100, 100, 0); return 1;
    case 12: case 497: zoom(c, 0.5); return 1;
    case 13: zoom(c, 2.0); return 1;
    case 65:
        if (c->nzs > 0) { c->nzs--; view_set(c, c->zs[c->nzs][0], c->zs[c->nzs][1], c->zs[c->nzs][2], c->zs[c->nzs][3], 0); raise_ev(Channel, 5, 0); return 1; }
        return 0;
    case 103: raise_ev(Channel, 56, 0); return 1;                          /* redraw now */
    case 493: case 494: case 495: case 496:                                 /* pages: one page per file */
        if (!c->file[0]) return 0; c->page = 1; return 1;
    case 435: if (c->d.nlayouts > 1) { snprintf(c->layout, sizeof c->layout, "%s", c->d.layouts[1]); raise_ev(Channel, 5, 0); } return 1;
    case 436: strcpy(c->layout, "Model"); raise_ev(Channel, 5, 0); return 1;
    case 76: if (red_delete_selected(c) > 0) raise_ev(Channel, 28, 0); return 1;   /* delete selected entities */
    case 100: while (c->nre) { c->re[0].selected = 1; for (int i = 0; i < c->nre; i++) c->re[i].selected = 1; red_delete_selected(c); }
              raise_ev(Channel, 28, 0); return 1;                            /* delete all redlines */
    case 211: return red_create_symbol(Channel);
    case 105: case 168: case 405: case 406: case 407:                       /* link drawing commands */
        if (!c->file[0]) return 0; c->st[2] = 1; link_add(c, "", "", 0, 1, 0, 0); raise_ev(Channel, 35, 0); return 1;
    case 106: for (int i = 0; i < c->nlinks; i++) if (c->links[i].handle == c->cur_link) { memmove(&c->links[i], &c->links[i + 1], sizeof(Link) * (c->nlinks - i - 1)); c->nlinks--; break; } return 1;
    case 111: c->nlinks = 0; c->cur_link = 0; return 1;
    case 104:                                                               /* previous link: the file before */
        if (c->nhist > 1) { char prev[512]; snprintf(prev, sizeof prev, "%s", c->hist[c->nhist - 2]); c->nhist -= 2; return draw_file(Channel, prev, 0) == 0; }
        return 0;
    case 7: case 24: raise_ev(Channel, 18, 0); raise_ev(Channel, 20, 0); return 1;   /* print */
    case 68: raise_ev(Channel, 19, 0); raise_ev(Channel, 20, 0); return 1;           /* export */
    case 490: c->st[45] = 1; return 1;
    case 491: c->st[45] = 0; return 1;
    default: return 1;                                  /* dialogs and modes: recorded only */
    }
}

EXPORT int PostDrawWndCommand(int Channel, int WinMessage, intptr_t wParam, intptr_t lParam)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    c->st[255] = (int)wParam; return 1;
}

/* ---------- callbacks ---------- */
EXPORT int SetEventCallBackEx(int Channel, evcb_t Address) { Chan *c = ch_get(Channel); if (!c) return 0; c->evcb = Address; return 1; }
EXPORT int SetCoordsCallBack(int Channel, coordcb_t Address) { Chan *c = ch_get(Channel); if (!c) return 0; c->coordcb = Address; return 1; }

/* ---------- layers, layouts, views ---------- */
EXPORT int GetFirstLayerName(int Channel, void *LayerName)
{
    Chan *c = ch_get(Channel); put(LayerName, ""); if (!c || !c->open || !c->d.nlayers) return 0;
    c->lay_cur = 0; put(LayerName, c->d.layers[0].name); return c->d.nlayers;
}
EXPORT int GetNextLayerName(int Channel, void *LayerName)
{
    Chan *c = ch_get(Channel); put(LayerName, ""); if (!c || !c->open || c->lay_cur + 1 >= c->d.nlayers) return 0;
    put(LayerName, c->d.layers[++c->lay_cur].name); return 1;
}
static DLayer *layer_find(Chan *c, const char *n) { for (int i = 0; i < c->d.nlayers; i++) if (!strcasecmp(c->d.layers[i].name, S(n))) return &c->d.layers[i]; return NULL; }

/* Attrib 1 visible (answers 1 when on), 2 colour index, 3 frozen */
EXPORT int GetLayerAttributes(int Channel, const char *LayerName, int Attrib)
{
    Chan *c = ch_get(Channel); DLayer *l; if (!c || !(l = layer_find(c, LayerName))) return -1;
    switch (Attrib) { case 1: return l->on ? 1 : 0; case 2: return l->color; case 3: return l->frozen; default: return -1; }
}
EXPORT int SetLayerAttributes(int Channel, const char *LayerName, int Visible, int ColorIndex)
{
    Chan *c = ch_get(Channel); DLayer *l; if (!c || !(l = layer_find(c, LayerName))) return 0;
    l->on = Visible != 0; if (ColorIndex >= 0 && ColorIndex <= 255) l->color = ColorIndex; return 1;
}
EXPORT int SaveCurrentLayerConfig(int Channel, const char *ConfigName)
{
    Chan *c = ch_get(Channel); if (!c || !c->open || !ConfigName || !*ConfigName) return 0;
    LCfg *k = NULL; for (int i = 0; i < c->nlcfgs; i++) if (!strcmp(c->lcfgs[i].name, ConfigName)) k = &c->lcfgs[i];
    if (!k) { k = GROW(c->lcfgs, c->nlcfgs); snprintf(k->name, sizeof k->name, "%s", ConfigName); }
    free(k->vis); k->vis = calloc(c->d.nlayers + 1, 1);
    for (int i = 0; i < c->d.nlayers; i++) k->vis[i] = c->d.layers[i].on ? '1' : '0';
    return 1;
}
EXPORT int GetFirstLayerConfigName(int Channel, void *Name)
{
    Chan *c = ch_get(Channel); put(Name, ""); if (!c || !c->nlcfgs) return 0;
    c->lcfg_cur = 0; put(Name, c->lcfgs[0].name); return c->nlcfgs;
}
EXPORT int GetNextLayerConfigName(int Channel, void *Name)
{
    Chan *c = ch_get(Channel); put(Name, ""); if (!c || c->lcfg_cur + 1 >= c->nlcfgs) return 0;
    put(Name, c->lcfgs[++c->lcfg_cur].name); return 1;
}

EXPORT int GetFirstLayoutName(int Channel, void *LayoutName)
{
    Chan *c = ch_get(Channel); put(LayoutName, ""); if (!c || !c->open || !c->file[0] || !c->d.nlayouts) return 0;
    c->lo_cur = 0; put(LayoutName, c->d.layouts[0]); return c->d.nlayouts;
}
EXPORT int GetNextLayoutName(int Channel, void *LayoutName)
{
    Chan *c = ch_get(Channel); put(LayoutName, ""); if (!c || !c->open || c->lo_cur + 1 >= c->d.nlayouts) return 0;
    put(LayoutName, c->d.layouts[++c->lo_cur]); return 1;
}
EXPORT int GetCurrentLayoutName(int Channel, void *LayoutName)
{
    Chan *c = ch_get(Channel); put(LayoutName, ""); if (!c || !c->open || !c->file[0]) return 0;
    put(LayoutName, c->layout); return 1;
}
EXPORT int SetActiveLayout(int Channel, const char *LayoutName, int ApplyToCurrentFile)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    for (int i = 0; i < c->d.nlayouts; i++) if (!strcasecmp(c->d.layouts[i], S(LayoutName))) {
        snprintf(c->layout, sizeof c->layout, "%s", c->d.layouts[i]); return 1;
    }
    return 0;
}

EXPORT int GetFirstViewName(int Channel, void *ViewName)
{
    Chan *c = ch_get(Channel); put(ViewName, ""); if (!c || !c->open || !c->d.nviews) return 0;
    c->vw_cur = 0; put(ViewName, c->d.views[0].name); return c->d.nviews;
}
EXPORT int GetNextViewName(int Channel, void *ViewName)
{
    Chan *c = ch_get(Channel); put(ViewName, ""); if (!c || !c->open || c->vw_cur + 1 >= c->d.nviews) return 0;
    put(ViewName, c->d.views[++c->vw_cur].name); return 1;
}
static DView *view_find(Chan *c, const char *n) { for (int i = 0; i < c->d.nviews; i++) if (!strcasecmp(c->d.views[i].name, S(n))) return &c->d.views[i]; return NULL; }
EXPORT int GetNamedViewInfoByTag(int Channel, const char *ViewName, const char *Tag, void *Value)
{
    Chan *c = ch_get(Channel); DView *v; char b[128] = ""; put(Value, "");
    if (!c || !(v = view_find(c, ViewName))) return 0;
    if (!strcasecmp(S(Tag), "LayoutName")) snprintf(b, sizeof b, "%s", c->d.nlayouts ? c->d.layouts[0] : "Model");
    else if (!strcasecmp(S(Tag), "Height")) snprintf(b, sizeof b, "%g", v->h);
    else if (!strcasecmp(S(Tag), "Width")) snprintf(b, sizeof b, "%g", v->w);
    else if (!strcasecmp(S(Tag), "Center")) snprintf(b, sizeof b, "%g,%g", v->cx, v->cy);
    else return 0;
    put(Value, b); return 1;
}
EXPORT int ViewStoredView(int Channel, const char *ViewName)
{
    Chan *c = ch_get(Channel); DView *v; if (!c || !(v = view_find(c, ViewName))) return 0;
    double w = v->w > 0 ? v->w : v->h, h = v->h > 0 ? v->h : w; if (w <= 0) w = h = 1;
    view_set(c, v->cx - w / 2, v->cy - h / 2, v->cx + w / 2, v->cy + h / 2, 1); return 1;
}

/* xrefs and rasters of a named drawing (the loaded one when it is the same file) */
static Dwg *dwg_for(Chan *c, const char *file)
{
    if (!file || !*file || !strcasecmp(file, c->file)) return &c->d;
    if (c->xr_tmp_ok) dwg_free(&c->xr_tmp);
    c->xr_tmp_ok = ftype_of(file) == 5 && dwg_parse(file, &c->xr_tmp);
    return c->xr_tmp_ok ? &c->xr_tmp : NULL;
}
static int xref_next(Chan *c, void *buf)
{
    for (c->xr_cur++; c->xr_d && c->xr_cur < c->xr_d->nblocks; c->xr_cur++)
        if (c->xr_d->blocks[c->xr_cur].flags & 4) { put(buf, c->xr_d->blocks[c->xr_cur].path[0] ? c->xr_d->blocks[c->xr_cur].path : c->xr_d->blocks[c->xr_cur].name); return 1; }
    return 0;
}
EXPORT int GetFirstXrefBlock(int Channel, const char *FileName, void *BlockName)
{
    Chan *c = ch_get(Channel); put(BlockName, ""); if (!c) return 0;
    c->xr_d = dwg_for(c, FileName); c->xr_cur = -1; if (!c->xr_d) return 0;
    int n = 0; for (int i = 0; i < c->xr_d->nblocks; i++) if (c->xr_d->blocks[i].flags & 4) n++;
    return xref_next(c, BlockName) ? n : 0;
}
EXPORT int GetNextXrefBlock(int Channel, void *BlockName) { Chan *c = ch_get(Channel); put(BlockName, ""); return c ? xref_next(c, BlockName) : 0; }
EXPORT int GetFirstRasterReference(int Channel, const char *DrawingFileName, void *RasterFileName)
{
    Chan *c = ch_get(Channel); put(RasterFileName, ""); if (!c) return 0;
    c->ras_d = dwg_for(c, DrawingFileName); c->ras_cur = 0; if (!c->ras_d || !c->ras_d->nrasters) return 0;
    put(RasterFileName, c->ras_d->rasters[0]); return c->ras_d->nrasters;
}
EXPORT int GetNextRasterReference(int Channel, void *RasterFileName)
{
    Chan *c = ch_get(Channel); put(RasterFileName, ""); if (!c || !c->ras_d || c->ras_cur + 1 >= c->ras_d->nrasters) return 0;
    put(RasterFileName, c->ras_d->rasters[++c->ras_cur]); return 1;
}

/* ---------- drawing entities: texts, inserts, attributes ---------- */
static int type_in(const char *type, const char *list)
{
    if (!list || !*list || !strcmp(list, "*")) return 1;
    char b[512]; snprintf(b, sizeof b, "%s", list);
    for (char *t = strtok(b, " ,;"); t; t = strtok(NULL, " ,;")) if (!strcasecmp(t, type)) return 1;
    return 0;
}
static int ent_seek(Chan *c, int from, const char *types)
{
    for (int i = from; i < c->d.nents; i++) if (type_in(c->d.ents[i].type, types)) { c->ent_cur = i; c->attr_cur = -1; return 1; }
    c->ent_cur = c->d.nents; return 0;
}
EXPORT int GetFirstEntity(int Channel, const char *EntityType, const char *LayoutList)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    snprintf(c->ent_types, sizeof c->ent_types, "%s", S(EntityType));
    return ent_seek(c, 0, c->ent_types);
}
EXPORT int GetNextEntity(int Channel) { Chan *c = ch_get(Channel); if (!c || !c->open) return 0; return ent_seek(c, c->ent_cur + 1, c->ent_types); }

EXPORT int LoadTextEntities(int Channel)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    int n = 0; for (int i = 0; i < c->d.nents; i++) if (type_in(c->d.ents[i].type, "TEXT MTEXT")) n++;
    c->ent_cur = -1; return n;
}
EXPORT int GetFirstTextEntity(int Channel) { Chan *c = ch_get(Channel); if (!c || !c->open) return 0; return ent_seek(c, 0, "TEXT MTEXT"); }
EXPORT int GetNextTextEntity(int Channel) { Chan *c = ch_get(Channel); if (!c || !c->open) return 0; return ent_seek(c, c->ent_cur + 1, "TEXT MTEXT"); }

EXPORT int LoadBlockInsertData(int Channel)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    int n = 0; for (int i = 0; i < c->d.nents; i++) if (!strcmp(c->d.ents[i].type, "INSERT")) n++;
    c->ent_cur = -1; return n;
}
EXPORT int GetFirstBlockInsert(int Channel, void *BlockName)
{
    Chan *c = ch_get(Channel); put(BlockName, ""); if (!c || !c->open || !ent_seek(c, 0, "INSERT")) return 0;
    put(BlockName, c->d.ents[c->ent_cur].block); return 1;
}
EXPORT int GetNextBlockInsert(int Channel, void *BlockName)
{
    Chan *c = ch_get(Channel); put(BlockName, ""); if (!c || !c->open || !ent_seek(c, c->ent_cur + 1, "INSERT")) return 0;
    put(BlockName, c->d.ents[c->ent_cur].block); return 1;
}

static DEnt *cur_ent(Chan *c) { return (c && c->ent_cur >= 0 && c->ent_cur < c->d.nents) ? &c->d.ents[c->ent_cur] : NULL; }

/* tags are group codes: 0 type, 1 text, 2 block name, 5 handle, 8 layer, 10/20 position */
EXPORT int GetEntityInfoByTag(int Channel, const char *Tag, void *Value)
{
    Chan *c = ch_get(Channel); DEnt *e = cur_ent(c); char b[64]; put(Value, "");
    if (!e) return 0;
    const char *t = S(Tag);
    if (!strcmp(t, "0") || !strcasecmp(t, "TYPE")) put(Value, e->type);
    else if (!strcmp(t, "1") || !strcasecmp(t, "TEXT")) put(Value, e->text);
    else if (!strcmp(t, "2") || !strcasecmp(t, "BLOCK")) put(Value, e->block);
    else if (!strcmp(t, "5") || !strcasecmp(t, "HANDLE")) put(Value, e->handle);
    else if (!strcmp(t, "8") || !strcasecmp(t, "LAYER")) put(Value, e->layer);
    else if (!strcmp(t, "10")) { snprintf(b, sizeof b, "%g", e->x); put(Value, b); }
    else if (!strcmp(t, "20")) { snprintf(b, sizeof b, "%g", e->y); put(Value, b); }
    else return 0;
    return 1;
}

EXPORT int LoadBlockInsertAttributes(int Channel)
{
    Chan *c = ch_get(Channel); DEnt *e = cur_ent(c); if (!e || strcmp(e->type, "INSERT")) return 0;
    c->attr_cur = -1; return e->nattr;
}
static int attr_put(Chan *c, void *Tag, void *Value)
{
    DEnt *e = cur_ent(c); put(Tag, ""); put(Value, "");
    if (!e || c->attr_cur < 0 || c->attr_cur >= e->nattr) return 0;
    put(Tag, e->attrs[c->attr_cur].tag); put(Value, e->attrs[c->attr_cur].val); return 1;
}
EXPORT int GetFirstEntityData(int Channel, void *Tag, void *Value) { Chan *c = ch_get(Channel); if (!c) return 0; c->attr_cur = 0; return attr_put(c, Tag, Value); }
EXPORT int GetNextEntityData(int Channel, void *Tag, void *Value) { Chan *c = ch_get(Channel); if (!c) return 0; c->attr_cur++; return attr_put(c, Tag, Value); }

/* ---------- bitmaps of the drawing ---------- */
EXPORT int GetDwgBitMap(int Channel, intptr_t *hBitmap)
{
    Chan *c = ch_get(Channel); if (hBitmap) *hBitmap = 0;
    if (!c || !c->open || !c->file[0]) return 0;
    intptr_t b = blank_bitmap(c->w > 0 ? c->w : 640, c->h > 0 ? c->h : 480, bg_argb(c));
    if (hBitmap) *hBitmap = b; return b ? 1 : 0;
}
/* GetDwgThumbNail's callers take its bitmap as a 32-bit handle, as Windows' GDI handles are. The libgdiplus
   object is handed out as a copy placed below 2 GB behind a header (mark, the object, the copy's size), which
   gdi32's DeleteObject stand-in recognises and frees with the object. */
static intptr_t low_handle(intptr_t b)
{
    if (!b) return 0;
    size_t n = malloc_usable_size((void *)b);
    char *m = mmap(NULL, n + 32, PROT_READ | PROT_WRITE, MAP_PRIVATE | MAP_ANONYMOUS | MAP_32BIT, -1, 0);
    if (m == MAP_FAILED) return 0;
    memcpy(m, "FLLOWBMP", 8); memcpy(m + 8, &b, sizeof b); memcpy(m + 16, &n, sizeof n); memcpy(m + 32, (void *)b, n);
    return (intptr_t)(m + 32);
}
EXPORT intptr_t GetDwgThumbNail(const char *DrawingFileName, const char *BitmapFileName)
{
    if (!file_exists(DrawingFileName)) return 0;
    intptr_t b = blank_bitmap(160, 120, 0xFFFFFFFF);
    if (b && BitmapFileName && *BitmapFileName) save_bitmap(b, BitmapFileName);
    return low_handle(b);
}

/* ---------- print and export ---------- */
EXPORT int PrintFile(int Channel, const char *FileName, int UseDialog)
{
    Chan *c = ch_get(Channel); if (!c) return 0;
    if (FileName && *FileName && !file_exists(FileName)) return 0;
    raise_ev(Channel, 18, 0); raise_ev(Channel, 20, 0); return 1;
}
EXPORT int TogglePrintText(int Channel, int Mode) { Chan *c = ch_get(Channel); if (!c) return 0; c->st[54] = Mode ? 1 : 0; return 1; }

EXPORT int ExportFile(int Channel, const char *Drawing, const char *ToDrawing)
{
    Chan *c = ch_get(Channel); if (!c) return 0;
    const char *src = (Drawing && *Drawing) ? Drawing : c->file;
    if (!file_exists(src) || !ToDrawing || !*ToDrawing) return 0;
    int ok = 0, t = ftype_of(ToDrawing);
    if (t >= 11 && is_raster(t)) {
        int h = c->cfgflag[48] > 0 ? c->cfgflag[48] : (c->h > 0 ? c->h : 480);
        int w = c->cfgflag[48] > 0 && c->h > 0 ? h * (c->w > 0 ? c->w : 640) / c->h : (c->w > 0 ? c->w : 640);
        intptr_t b = blank_bitmap(w, h, bg_argb(c));
        ok = save_bitmap(b, ToDrawing);
        if (b) { int (*disp)(void *) = dlsym(gdip, "GdipDisposeImage"); if (disp) disp((void *)b); }
    } else {
        char a[1024], b2[1024], buf[65536]; to_unix(a, src, sizeof a); to_unix(b2, ToDrawing, sizeof b2);
        FILE *i = fopen(a, "rb"), *o = i ? fopen(b2, "wb") : NULL; size_t n;
        if (i && o) { while ((n = fread(buf, 1, sizeof buf, i)) > 0) fwrite(buf, 1, n, o); ok = 1; }
        if (i) fclose(i); if (o) fclose(o);
    }
    if (ok) { raise_ev(Channel, 19, 0); raise_ev(Channel, 20, 0); }
    return ok;
}

/* ---------- palette ---------- */
EXPORT int GetColorInfo(int ColorNum, void *RGBVal, void *ColorName)
{
    char b[32];
    if (ColorNum < 0 || ColorNum > 255) { put(RGBVal, ""); put(ColorName, ""); return 0; }
    snprintf(b, sizeof b, "%d,%d,%d", FL_PALETTE[ColorNum][0], FL_PALETTE[ColorNum][1], FL_PALETTE[ColorNum][2]);
    put(RGBVal, b);
    if (FL_COLOR_NAMES[ColorNum]) put(ColorName, FL_COLOR_NAMES[ColorNum]); else { snprintf(b, sizeof b, "Color %d", ColorNum); put(ColorName, b); }
    return 1;
}
/* the palette dialog is plain: it answers the colour it was opened with */
EXPORT int GetColorPaletteIndex(intptr_t hwndParent, int x, int y, int *ColorNum, void *RGBstr, void *ColorName)
{
    int n = ColorNum ? *ColorNum : 7; if (n < 0 || n > 255) n = 7;
    if (ColorNum) *ColorNum = n;
    return GetColorInfo(n, RGBstr, ColorName);
}
EXPORT int FLSetDialogControlColors(int Type, int SubType, int Red, int Green, int Blue)
{
    int k = (Type * 8 + SubType) & 63; G->dlg_colors[k][0] = Type; G->dlg_colors[k][1] = SubType; G->dlg_colors[k][2] = Red; G->dlg_colors[k][3] = Green; G->dlg_colors[k][4] = Blue;
    return 1;
}
EXPORT int FLColorTest(intptr_t hwnd) { return 1; }

/* ---------- login, rights, versions: a single-user engine ---------- */
EXPORT int FLLogin(void *UserName, void *Password, int UseDialog) { return -99; }
EXPORT int GetUser(void *UserName, void *Password) { put(UserName, ""); put(Password, ""); return 0; }
EXPORT int HasRight(int Right) { return 0; }
EXPORT int SetRight(int Right, int Value) { return 0; }
EXPORT int ChangePassword(void) { return 0; }
EXPORT int ShowVersions(intptr_t hwnd) { return 1; }
EXPORT int FLSetDebugLoggingMode(int Mode) { int o = G->debug_mode; G->debug_mode = Mode; return o; }
EXPORT void FLFreeResources(void) { for (int i = 1; i < MAXCH; i++) if (C[i].open) CloseDwgWindow(i); }

EXPORT int WriteProblemReport(int Channel, const char *FileName, const char *Subject, const char *Description)
{
    char u[1024], txt[8192]; to_unix(u, FileName, sizeof u);
    Chan *c = ch_get(Channel);
    FILE *f = fopen(u, "wb"); if (!f) return 0;
    snprintf(txt, sizeof txt, "Problem report\r\nSubject: %s\r\nDescription: %s\r\nDrawing: %s\r\nEngine: drawing engine stand-in, single-user build\r\n",
             S(Subject), S(Description), c ? c->file : "");
    fputc(0xFF, f); fputc(0xFE, f);
    uint16_t w[8192]; int g = g_wide; g_wide = 1; int n = put(w, txt); g_wide = g;
    fwrite(w, 2, n, f); fclose(f); return 1;
}

EXPORT int GetGalriNexINIEntry(const char *Tag, void *Value, const char *DefaultStr, const char *Section, const char *Path, int GetFromINI)
{
    char u[1024], line[1024], sect[256] = ""; int found = 0;
    if (GetFromINI && Path && *Path && Section && *Section) {
        to_unix(u, Path, sizeof u); FILE *f = fopen(u, "r");
        while (f && fgets(line, sizeof line, f)) {
            char *l = trim(line);
            if (*l == '[') { char *e = strchr(l, ']'); if (e) *e = 0; snprintf(sect, sizeof sect, "%s", l + 1); continue; }
            char *eq = strchr(l, '=');
            if (eq && !strcasecmp(sect, Section)) { *eq = 0; if (!strcasecmp(trim(l), S(Tag))) { put(Value, trim(eq + 1)); found = 1; break; } }
        }
        if (f) fclose(f);
    }
    if (!found) put(Value, S(DefaultStr));
    return 1;
}

/* ---------- input and UI behaviour: plain ---------- */
EXPORT int BypassContextMenu(int Channel, int MenuIndex, int YesNo) { Chan *c = ch_get(Channel); if (!c) return 0; c->st[200 + (MenuIndex & 15)] = YesNo; return 1; }
EXPORT int MouseClickAction(int Channel, int MouseButtonNum, int TypeAction, int SubAction, int ThirdParam, const char *MenuString)
{ Chan *c = ch_get(Channel); if (!c || !c->open || MouseButtonNum < 1 || MouseButtonNum > 3) return 0; c->st[220 + MouseButtonNum] = TypeAction; return 1; }   /* what a click of that button does; the menu itself is drawn by no one */
EXPORT int SetClickSettings(int Channel, int a, int b, int d) { Chan *c = ch_get(Channel); return c ? 1 : 0; }
EXPORT int FLSetCursor(int Channel, int CursorIndex, const char *CursorFileName) { return file_exists(CursorFileName) ? 1 : 0; }
EXPORT int GetFirstDroppedFile(int Channel, void *FileName) { put(FileName, ""); return 0; }
EXPORT int GetNextDroppedFile(int Channel, void *FileName) { put(FileName, ""); return 0; }

/* ---------- the overview window: plain ---------- */
EXPORT intptr_t OpenEmbeddedOverLookWindow(intptr_t hParent, int Channel, int Xpos, int Ypos, int Width, int Height)
{ G->ov_open = 1; G->ov_channel = Channel; Chan *c = ch_get(Channel); if (c) c->st[45] = 1; return 0x20000 + Channel; }
EXPORT int CloseEmbeddedOverLookWindow(void) { Chan *c = ch_get(G->ov_channel); if (c) c->st[45] = 0; G->ov_open = 0; return 1; }
EXPORT int EmbeddedOverLookChangeChannel(int Channel) { if (!G->ov_open) return 0; G->ov_channel = Channel; return 1; }
EXPORT int EmbeddedOverLookWindowSize(int Xpos, int Ypos, int Width, int Height) { return G->ov_open; }
EXPORT int EmbeddedOverLookZoomPrevious(void) { return G->ov_open ? SendFLCommand(G->ov_channel, 65, 0) : 0; }
EXPORT int EmbeddedOverLookZoomToReticle(void) { return G->ov_open; }
EXPORT int EmbeddedOverlookSetReticleStyle(int Style, const char *FillColor, const char *BorderColor) { G->ov_style = Style; return 1; }
