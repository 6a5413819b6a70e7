/* Stands in for the drawing engine flengine.dll / fleng32.dll: shared state of the stand-in (see flengine.c). */
#ifndef FLENGINE_H
#define FLENGINE_H
#include <stdint.h>
#include <stddef.h>
#include <pthread.h>

#define EXPORT __attribute__((visibility("default")))
#define MAXCH 102          /* channels 1 to 101 */
#define NCFG 1024
#define NSTAT 256
#define NPROP 40

typedef void (*evcb_t)(int ch, int ev, intptr_t data);
typedef void (*coordcb_t)(int ch, double x, double y);

typedef struct { char *tag, *val; } Attr;
typedef struct { char type[24]; char layer[128]; char *text; char block[128]; char handle[24];
                 double x, y; int nattr; Attr *attrs; } DEnt;          /* an entity of the drawing */
typedef struct { char name[128]; int color, on, frozen; } DLayer;
typedef struct { char name[128]; double cx, cy, w, h; } DView;
typedef struct { char name[128]; char path[512]; int flags; double x1, y1, x2, y2; int hasext; } DBlock;   /* extents of its entities */
typedef struct {
    DLayer *layers; int nlayers;
    char (*layouts)[128]; int nlayouts;
    DView *views; int nviews;
    DEnt *ents; int nents;
    DBlock *blocks; int nblocks;
    char (*rasters)[512]; int nrasters;
    double ex1, ey1, ex2, ey2; int hasext;
} Dwg;

typedef struct { char type[24]; char tag[24]; char *prop[NPROP]; double x1, y1, x2, y2; int selected; } REnt;
typedef struct { char *prop[16]; } RLayer;     /* prop[0] name, 1 visible, 2 colour */
typedef struct { char *prop[16]; } RGroup;     /* prop[0] name, 2 user, 3 notes, 4 date, 6 visible */
typedef struct { char file[512]; int on, current; } RRef;
typedef struct { int handle; char *data[32]; double x1, y1, x2, y2; } Link;
typedef struct { char name[128]; char *vis; } LCfg;   /* saved layer configuration: '1'/'0' per layer */

typedef struct {
    int open; intptr_t hparent; int x, y, w, h;
    char file[1024]; int ftype; int temp; int page;
    int cfgflag[NCFG]; char *cfgstr[NCFG];
    int st[NSTAT];
    double vx1, vy1, vx2, vy2;             /* the view (window coords) */
    double zs[32][4]; int nzs;             /* zoom previous stack */
    char layout[128];
    Dwg d;
    int ent_cur, txt_cur, ins_cur, attr_cur, lay_cur, lo_cur, vw_cur, xr_cur, ras_cur, lcfg_cur;
    int tool;                              /* last drawing command */
    int bg64;                              /* background: 1 config 64 ("R,G,B"), 0 config 2 (palette index) */
    /* redline */
    REnt *re; int nre; int re_cur, sel_cur, tag_seq;
    RLayer *rl; int nrl; int rl_cur; char rl_current[128];
    RGroup *rg; int nrg; int rg_cur; char rg_current[128]; int none_visible;
    char *defprop[NPROP];                  /* properties of the next entity drawn */
    RRef *refs; int nrefs; int ref_cur;
    char *flash;
    int sym_cur, lsym_cur; char (*syms)[128]; int nsyms; char (*lsyms)[128]; int nlsyms;
    int fs_cur, ls_cur;
    Link *links; int nlinks; int link_seq; int cur_link; int find_link_mode;
    char (*hist)[512]; int nhist; int hist_cur;
    LCfg *lcfgs; int nlcfgs;
    char ent_types[512];
    Dwg xr_tmp; int xr_tmp_ok; Dwg *xr_d, *ras_d;
    evcb_t evcb; coordcb_t coordcb;
    int busy, closing;                     /* draws running on the channel; a close waiting for their end */
} Chan;

/* one state per process, whichever file name (flengine.dll, fleng32.dll, lib*.so ...) loaded this copy */
typedef struct { Chan ch[MAXCH]; int debug_mode, ov_open, ov_channel, ov_style; int dlg_colors[64][5]; pthread_mutex_t lock; } Shared;
extern Shared *G;
extern Chan *C;
extern __thread int g_wide;
Chan *ch_get(int ch);
int put(void *buf, const char *s);
char *xstrdup(const char *s);
void setstr(char **p, const char *s);
const char *S(const char *s);
void to_unix(char *dst, const char *src, size_t n);
void raise_ev(int ch, int ev, intptr_t data);
int file_exists(const char *p);
void red_reset(Chan *c);
void dwg_free(Dwg *d);
int dwg_parse(const char *path, Dwg *d);
intptr_t blank_bitmap(int w, int h, uint32_t argb);
int save_bitmap(intptr_t bmp, const char *path);
uint32_t parse_color(const char *s, uint32_t dflt);
uint32_t pal_argb(int idx);
void now_str(char *buf, size_t n);
int red_add_entity(Chan *c, const char *type, const char *tag, const char *symbol);
#endif
