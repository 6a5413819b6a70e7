/* Stands in for the drawing engine flengine.dll / fleng32.dll: redline layers, groups, entities, selection,
   redline references, symbol libraries (block definitions of a DXF file) and links, kept per channel. */
#define _GNU_SOURCE
#include "flengine.h"
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

#define GROW(arr, n) (arr = realloc(arr, sizeof *arr * ((n) + 1)), memset(&arr[n], 0, sizeof *arr), &arr[(n)++])

static const char *user_name(void) { const char *u = getenv("USER"); return u && *u ? u : "User"; }

/* ---------- reset ---------- */
void red_reset(Chan *c)
{
    for (int i = 0; i < c->nre; i++) for (int j = 0; j < NPROP; j++) free(c->re[i].prop[j]);
    for (int i = 0; i < c->nrl; i++) for (int j = 0; j < 16; j++) free(c->rl[i].prop[j]);
    for (int i = 0; i < c->nrg; i++) for (int j = 0; j < 16; j++) free(c->rg[i].prop[j]);
    for (int i = 0; i < c->nlinks; i++) for (int j = 0; j < 32; j++) free(c->links[i].data[j]);
    free(c->re); free(c->rl); free(c->rg); free(c->refs); free(c->links); free(c->flash);
    c->re = NULL; c->rl = NULL; c->rg = NULL; c->refs = NULL; c->links = NULL; c->flash = NULL;
    c->nre = c->nrl = c->nrg = c->nrefs = c->nlinks = 0; c->cur_link = 0;
    c->rg_current[0] = 0; c->none_visible = 1; c->tag_seq = 0;
    /* one redline layer to draw on */
    RLayer *l = GROW(c->rl, c->nrl);
    l->prop[0] = xstrdup("Default"); l->prop[1] = xstrdup("1"); l->prop[2] = xstrdup("1");
    strcpy(c->rl_current, "Default");
    static const int di[] = {2, 4, 5, 6, 7, 8, 11, 14}; static const char *dv[] = {"1", "0.2", "Standard", "Continuous", "0.000", "0", "0", "0"};
    for (int i = 0; i < 8; i++) if (!c->defprop[di[i]]) c->defprop[di[i]] = xstrdup(dv[i]);
}

/* ---------- lookups ---------- */
static RLayer *rl_find(Chan *c, const char *n) { for (int i = 0; i < c->nrl; i++) if (!strcasecmp(c->rl[i].prop[0], S(n))) return &c->rl[i]; return NULL; }
static RGroup *rg_find(Chan *c, const char *n) { for (int i = 0; i < c->nrg; i++) if (!strcasecmp(c->rg[i].prop[0], S(n))) return &c->rg[i]; return NULL; }
static REnt *re_find(Chan *c, const char *t) { for (int i = 0; i < c->nre; i++) if (!strcasecmp(c->re[i].tag, S(t))) return &c->re[i]; return NULL; }

/* calls fn for each tag of a "|"-separated list */
static int each_tag(Chan *c, const char *tags, int (*fn)(Chan *, REnt *, void *), void *arg)
{
    char *b = xstrdup(tags), *sv; int n = 0;
    for (char *t = strtok_r(b, "|,; ", &sv); t; t = strtok_r(NULL, "|,; ", &sv)) { REnt *e = re_find(c, t); if (e) n += fn(c, e, arg); }
    free(b); return n;
}

/* ---------- entities ---------- */
int red_add_entity(Chan *c, const char *type, const char *tag, const char *symbol)
{
    if (!rl_find(c, c->rl_current)) {
        if (!c->nrl) { RLayer *l = GROW(c->rl, c->nrl); l->prop[0] = xstrdup("Default"); l->prop[1] = xstrdup("1"); l->prop[2] = xstrdup("1"); }
        snprintf(c->rl_current, sizeof c->rl_current, "%s", c->rl[0].prop[0]);
    }
    REnt *e = GROW(c->re, c->nre);
    snprintf(e->type, sizeof e->type, "%s", type);
    if (tag && *tag) snprintf(e->tag, sizeof e->tag, "%s", tag);
    else snprintf(e->tag, sizeof e->tag, "%X", 0x1000 + ++c->tag_seq);
    for (int i = 0; i < NPROP; i++) if (c->defprop[i]) e->prop[i] = xstrdup(c->defprop[i]);
    char d[32]; now_str(d, sizeof d);
    setstr(&e->prop[9], c->rl_current); setstr(&e->prop[18], d); setstr(&e->prop[19], user_name());
    setstr(&e->prop[21], rg_find(c, c->rg_current) ? c->rg_current : "");
    setstr(&e->prop[22], S(symbol));
    setstr(&e->prop[1], !strcmp(type, "NOTE") || !strcmp(type, "STICKY NOTE") ? "Note" : "");
    /* placed inside the view, a little further along for each entity */
    double w = c->vx2 - c->vx1, h = c->vy2 - c->vy1; int k = (c->nre - 1) % 8;
    e->x1 = c->vx1 + w * (0.1 + 0.1 * k); e->y1 = c->vy1 + h * (0.1 + 0.1 * k);
    e->x2 = e->x1 + w * 0.1; e->y2 = e->y1 + h * 0.1;
    return c->nre;
}

static int del_one(Chan *c, REnt *e, void *a) { (void)a; e->selected = 2; return 1; }
static int purge(Chan *c)
{
    int n = 0;
    for (int i = 0; i < c->nre;) {
        if (c->re[i].selected == 2) { for (int j = 0; j < NPROP; j++) free(c->re[i].prop[j]); memmove(&c->re[i], &c->re[i + 1], sizeof(REnt) * (c->nre - i - 1)); c->nre--; n++; }
        else i++;
    }
    return n;
}
int red_delete_selected(Chan *c) { for (int i = 0; i < c->nre; i++) if (c->re[i].selected) c->re[i].selected = 2; return purge(c); }

EXPORT int DeleteRedEntity(int Channel, const char *Handle, int EraseFlag)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    for (int i = 0; i < c->nre; i++) if (c->re[i].selected == 2) c->re[i].selected = 0;
    int n = each_tag(c, Handle, del_one, NULL); purge(c); return n > 0 ? 1 : 0;
}

static void bounds_str(char *b, size_t n, double x1, double y1, double x2, double y2) { snprintf(b, n, "%.4f,%.4f,%.4f,%.4f", x1, y1, x2, y2); }
struct bb { double x1, y1, x2, y2; int n; };
static int bb_add(Chan *c, REnt *e, void *a)
{
    struct bb *b = a;
    if (!b->n) { b->x1 = e->x1; b->y1 = e->y1; b->x2 = e->x2; b->y2 = e->y2; }
    else { if (e->x1 < b->x1) b->x1 = e->x1; if (e->y1 < b->y1) b->y1 = e->y1; if (e->x2 > b->x2) b->x2 = e->x2; if (e->y2 > b->y2) b->y2 = e->y2; }
    b->n++; return 1;
}

/* Handle: a tag (or "|" list), "" the properties of the next entity drawn, "-1" the selected entities.
   Indexes: 0 and 9 layer, 1 note text, 2 colour, 4 text height, 5 font style, 6 line style, 7 line width,
   15 bounds "x1,y1,x2,y2", 18 date, 19 user, 20 type, 21 group, 22 symbol name. */
EXPORT int GetRedEntityProperties(int Channel, const char *Handle, int PropIndex, void *PropertyString)
{
    Chan *c = ch_get(Channel); put(PropertyString, "");
    if (!c || !c->open || PropIndex < 0 || PropIndex >= NPROP) return 0;
    int pi = PropIndex == 0 ? 9 : PropIndex;
    const char *h = S(Handle);
    if (!*h) {
        if (pi == 9) { put(PropertyString, c->rl_current); return 1; }
        if (!c->defprop[pi]) return -5;
        put(PropertyString, c->defprop[pi]); return 1;
    }
    REnt *e = NULL;
    if (!strcmp(h, "-1")) { for (int i = 0; i < c->nre && !e; i++) if (c->re[i].selected) e = &c->re[i]; if (!e) return -6; }
    if (pi == 15) {
        struct bb b = {0};
        if (e) { for (int i = 0; i < c->nre; i++) if (c->re[i].selected) bb_add(c, &c->re[i], &b); }
        else each_tag(c, h, bb_add, &b);
        if (!b.n) return 0;
        char s[128]; bounds_str(s, sizeof s, b.x1, b.y1, b.x2, b.y2); put(PropertyString, s); return 1;
    }
    if (!e) { char *b = xstrdup(h), *p = strchr(b, '|'); if (p) *p = 0; e = re_find(c, b); free(b); }
    if (!e) return 0;
    if (pi == 20) { put(PropertyString, e->type); return 1; }
    put(PropertyString, S(e->prop[pi])); return 1;
}

struct setp { int pi; const char *v; };
static int set_one(Chan *c, REnt *e, void *a)
{
    struct setp *s = a;
    if (s->pi == 9 && !rl_find(c, s->v)) return 0;
    if (s->pi == 21 && *S(s->v) && !rg_find(c, s->v)) return 0;
    setstr(&e->prop[s->pi], s->v); return 1;
}
EXPORT int SetRedEntityProperties(int Channel, const char *Handle, int PropIndex, const char *PropertyString, int RedrawFlag)
{
    Chan *c = ch_get(Channel); if (!c || !c->open || PropIndex < 0 || PropIndex >= NPROP) return 0;
    struct setp s = { PropIndex == 0 ? 9 : PropIndex, S(PropertyString) };
    const char *h = S(Handle);
    if (!*h) {
        if (s.pi == 9) { if (!rl_find(c, s.v)) return 0; snprintf(c->rl_current, sizeof c->rl_current, "%s", s.v); return 1; }
        setstr(&c->defprop[s.pi], s.v); return 1;
    }
    int n = 0;
    if (!strcmp(h, "-1")) { for (int i = 0; i < c->nre; i++) if (c->re[i].selected) n += set_one(c, &c->re[i], &s); }
    else n = each_tag(c, h, set_one, &s);
    return n > 0 ? 1 : 0;
}

/* ---------- tags, selection, flash ---------- */
static int tag_put(Chan *c, void *Tag, void *Type, void *Name)
{
    put(Tag, ""); put(Type, ""); put(Name, "");
    if (c->re_cur < 0 || c->re_cur >= c->nre) return 0;
    REnt *e = &c->re[c->re_cur]; put(Tag, e->tag); put(Type, e->type); put(Name, S(e->prop[22])); return 1;
}
EXPORT int FindFirstTagTypeAndName(int Channel, void *Tag, void *EntityType, void *EntityName)
{ Chan *c = ch_get(Channel); if (!c || !c->open) return 0; c->re_cur = 0; return tag_put(c, Tag, EntityType, EntityName) ? c->nre : 0; }
EXPORT int FindNextTagTypeAndName(int Channel, void *Tag, void *EntityType, void *EntityName)
{ Chan *c = ch_get(Channel); if (!c || !c->open) return 0; c->re_cur++; return tag_put(c, Tag, EntityType, EntityName); }

static int sel_one(Chan *c, REnt *e, void *a) { e->selected = *(int *)a ? 1 : 0; return 1; }
EXPORT int SelectRedlineEntitiesByTag(int Channel, const char *Tags, int SelectFlag)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    if (!Tags || !*Tags) { for (int i = 0; i < c->nre; i++) c->re[i].selected = SelectFlag ? 1 : 0; return 1; }
    return each_tag(c, Tags, sel_one, &SelectFlag) > 0 ? 1 : 0;
}
EXPORT int GetNumSelectedEntities(int Channel)
{ Chan *c = ch_get(Channel); if (!c || !c->open) return 0; int n = 0; for (int i = 0; i < c->nre; i++) n += c->re[i].selected != 0; return n; }
static int sel_next(Chan *c, int from, void *Tag)
{
    put(Tag, "");
    for (int i = from; i < c->nre; i++) if (c->re[i].selected) { c->sel_cur = i; put(Tag, c->re[i].tag); return 1; }
    c->sel_cur = c->nre; return 0;
}
EXPORT int GetFirstSelEntity(int Channel, void *Tag, int Reserved)
{ Chan *c = ch_get(Channel); if (!c || !c->open) { put(Tag, ""); return 0; } return sel_next(c, 0, Tag) ? GetNumSelectedEntities(Channel) : 0; }
EXPORT int GetNextSelEntity(int Channel, void *Tag, int Reserved)
{ Chan *c = ch_get(Channel); if (!c || !c->open) { put(Tag, ""); return 0; } return sel_next(c, c->sel_cur + 1, Tag); }

static int exists_one(Chan *c, REnt *e, void *a) { return 1; }
EXPORT int FlashRedEntByTag(int Channel, const char *Tag, int Fcolor, int Bcolor, int Duration)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    if (!each_tag(c, Tag, exists_one, NULL)) return 0;
    setstr(&c->flash, Tag); return 1;
}
EXPORT int KillRedlineFlash(int Channel) { Chan *c = ch_get(Channel); if (!c) return 0; free(c->flash); c->flash = NULL; return 1; }

EXPORT int DuplicateSelectedRedlineEntities(int Channel)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    int n0 = c->nre, n = 0; double dx = (c->vx2 - c->vx1) * 0.05;
    for (int i = 0; i < n0; i++) if (c->re[i].selected) {
        REnt *e = GROW(c->re, c->nre), *s = &c->re[i];
        *e = *s; snprintf(e->tag, sizeof e->tag, "%X", 0x1000 + ++c->tag_seq);
        for (int j = 0; j < NPROP; j++) e->prop[j] = s->prop[j] ? xstrdup(s->prop[j]) : NULL;
        e->x1 += dx; e->x2 += dx; s->selected = 0; n++;
    }
    if (n) raise_ev(Channel, 1001, 0);
    return n;
}
EXPORT int MoveSelectedRedlineEntities(int Channel)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    int n = 0; double dx = (c->vx2 - c->vx1) * 0.05;
    for (int i = 0; i < c->nre; i++) if (c->re[i].selected) { c->re[i].x1 += dx; c->re[i].x2 += dx; n++; }
    if (n) raise_ev(Channel, 1001, 0);
    return n;
}

EXPORT int PlaceRectangle(int Channel, double X1, double Y1, double X2, double Y2, int Color)
{ Chan *c = ch_get(Channel); return c && c->open ? 1 : 0; }

/* ---------- redline layers: 0 current, 1 visible, 2 colour, 9 rename ---------- */
EXPORT int CreateRedLayer(int Channel, const char *LayerName, int VisibleFlag, int Color)
{
    Chan *c = ch_get(Channel); if (!c || !c->open || !LayerName || !*LayerName || rl_find(c, LayerName)) return 0;
    RLayer *l = GROW(c->rl, c->nrl); char b[16];
    l->prop[0] = xstrdup(LayerName); l->prop[1] = xstrdup(VisibleFlag ? "1" : "0");
    snprintf(b, sizeof b, "%d", Color); l->prop[2] = xstrdup(b);
    return 1;
}
EXPORT int GetFirstRedLayerName(int Channel, void *LayerName)
{ Chan *c = ch_get(Channel); put(LayerName, ""); if (!c || !c->open || !c->nrl) return 0; c->rl_cur = 0; put(LayerName, c->rl[0].prop[0]); return c->nrl; }
EXPORT int GetNextRedLayerName(int Channel, void *LayerName)
{ Chan *c = ch_get(Channel); put(LayerName, ""); if (!c || !c->open || c->rl_cur + 1 >= c->nrl) return 0; put(LayerName, c->rl[++c->rl_cur].prop[0]); return 1; }
EXPORT int GetRedLayerSettings(int Channel, const char *LayerName, int PropIndex, void *ValueString)
{
    Chan *c = ch_get(Channel); put(ValueString, ""); if (!c || !c->open || PropIndex < 0 || PropIndex >= 16) return 0;
    if (PropIndex == 0 && (!LayerName || !*LayerName)) { if (!rl_find(c, c->rl_current)) return 0; put(ValueString, c->rl_current); return 1; }
    RLayer *l = rl_find(c, LayerName); if (!l) return 0;
    put(ValueString, S(l->prop[PropIndex == 9 ? 0 : PropIndex])); return 1;
}
EXPORT int SetRedLayerSettings(int Channel, const char *LayerName, int IndexNo, const char *ValueString)
{
    Chan *c = ch_get(Channel); if (!c || !c->open || IndexNo < 0 || IndexNo >= 16) return 0;
    RLayer *l = rl_find(c, LayerName); if (!l) return 0;
    if (IndexNo == 0) { snprintf(c->rl_current, sizeof c->rl_current, "%s", l->prop[0]); return 1; }
    if (IndexNo == 9) {
        if (!ValueString || !*ValueString || (rl_find(c, ValueString) && rl_find(c, ValueString) != l)) return 0;
        for (int i = 0; i < c->nre; i++) if (!strcasecmp(S(c->re[i].prop[9]), l->prop[0])) setstr(&c->re[i].prop[9], ValueString);
        if (!strcasecmp(c->rl_current, l->prop[0])) snprintf(c->rl_current, sizeof c->rl_current, "%s", ValueString);
        setstr(&l->prop[0], ValueString); return 1;
    }
    setstr(&l->prop[IndexNo], ValueString); return 1;
}

/* ---------- redline groups: 0 current, 1 rename, 2 user, 3 notes, 4 date, 5 extents, 6 visible ---------- */
EXPORT int CreateRedlineGroup(int Channel, const char *GroupName, const char *UserName, const char *Comment, int Reserved1, int Reserved2)
{
    Chan *c = ch_get(Channel); if (!c || !c->open || !GroupName || !*GroupName || !strcasecmp(GroupName, "None") || rg_find(c, GroupName)) return 0;
    RGroup *g = GROW(c->rg, c->nrg); char d[32]; now_str(d, sizeof d);
    g->prop[0] = xstrdup(GroupName); g->prop[2] = xstrdup(UserName); g->prop[3] = xstrdup(Comment);
    g->prop[4] = xstrdup(d); g->prop[6] = xstrdup("1");
    return 1;
}
EXPORT int DeleteRedlineGroup(int Channel, const char *GroupName, int IncludeEntitiesInGroup, int RedrawNow)
{
    Chan *c = ch_get(Channel); RGroup *g; if (!c || !c->open || !(g = rg_find(c, GroupName))) return 0;
    for (int i = 0; i < c->nre; i++) if (!strcasecmp(S(c->re[i].prop[21]), g->prop[0])) {
        if (IncludeEntitiesInGroup) c->re[i].selected = 2; else setstr(&c->re[i].prop[21], "");
    }
    purge(c);
    if (!strcasecmp(c->rg_current, g->prop[0])) c->rg_current[0] = 0;
    for (int j = 0; j < 16; j++) free(g->prop[j]);
    int k = (int)(g - c->rg); memmove(&c->rg[k], &c->rg[k + 1], sizeof(RGroup) * (c->nrg - k - 1)); c->nrg--;
    return 1;
}
EXPORT int GetFirstRedlineGroup(int Channel, void *GroupName)
{ Chan *c = ch_get(Channel); put(GroupName, ""); if (!c || !c->open || !c->nrg) return 0; c->rg_cur = 0; put(GroupName, c->rg[0].prop[0]); return c->nrg; }
EXPORT int GetNextRedlineGroup(int Channel, void *GroupName)
{ Chan *c = ch_get(Channel); put(GroupName, ""); if (!c || !c->open || c->rg_cur + 1 >= c->nrg) return 0; put(GroupName, c->rg[++c->rg_cur].prop[0]); return 1; }

EXPORT int GetRedlineGroupProperties(int Channel, const char *GroupName, int PropIndex, void *PropertyString)
{
    Chan *c = ch_get(Channel); put(PropertyString, ""); if (!c || !c->open || PropIndex < 0 || PropIndex >= 16) return 0;
    if (PropIndex == 0 && (!GroupName || !*GroupName)) { if (!rg_find(c, c->rg_current)) return 0; put(PropertyString, c->rg_current); return 1; }
    if (GroupName && !strcasecmp(GroupName, "None") && !rg_find(c, GroupName)) {
        if (PropIndex == 6) { put(PropertyString, c->none_visible ? "1" : "0"); return 1; }
        return 0;
    }
    RGroup *g = rg_find(c, GroupName); if (!g) return 0;
    if (PropIndex == 5) {
        struct bb b = {0};
        for (int i = 0; i < c->nre; i++) if (!strcasecmp(S(c->re[i].prop[21]), g->prop[0])) bb_add(c, &c->re[i], &b);
        if (!b.n) return 0;
        char s[128]; bounds_str(s, sizeof s, b.x1, b.y1, b.x2, b.y2); put(PropertyString, s); return 1;
    }
    put(PropertyString, S(g->prop[PropIndex == 1 ? 0 : PropIndex])); return 1;
}
EXPORT int SetRedlineGroupProperties(int Channel, const char *GroupName, int PropIndex, const char *PropertyString, int RedrawNow)
{
    Chan *c = ch_get(Channel); if (!c || !c->open || PropIndex < 0 || PropIndex >= 16 || PropIndex == 5) return 0;
    if (GroupName && !strcasecmp(GroupName, "None") && !rg_find(c, GroupName)) {
        if (PropIndex == 6) { c->none_visible = atoi(S(PropertyString)) != 0; return 1; }
        if (PropIndex == 0) { c->rg_current[0] = 0; return 1; }
        return 0;
    }
    RGroup *g = rg_find(c, GroupName); if (!g) return 0;
    if (PropIndex == 0) { snprintf(c->rg_current, sizeof c->rg_current, "%s", g->prop[0]); return 1; }
    if (PropIndex == 1) {
        if (!PropertyString || !*PropertyString || (rg_find(c, PropertyString) && rg_find(c, PropertyString) != g)) return 0;
        for (int i = 0; i < c->nre; i++) if (!strcasecmp(S(c->re[i].prop[21]), g->prop[0])) setstr(&c->re[i].prop[21], PropertyString);
        if (!strcasecmp(c->rg_current, g->prop[0])) snprintf(c->rg_current, sizeof c->rg_current, "%s", PropertyString);
        setstr(&g->prop[0], PropertyString); return 1;
    }
    setstr(&g->prop[PropIndex], PropertyString); return 1;
}

/* ---------- redline styles ---------- */
static const char *FONTS[] = {"Standard", "Arial", "Courier New", "Times New Roman", NULL};
static const char *LSTYLES[] = {"Continuous", "Dashed", "Dotted", "DashDot", NULL};
static int list_first(const char **l, int *cur, void *buf) { *cur = 0; put(buf, l[0]); int n = 0; while (l[n]) n++; return n; }
static int list_next(const char **l, int *cur, void *buf) { put(buf, ""); if (!l[*cur + 1]) return 0; put(buf, l[++*cur]); return 1; }
EXPORT int GetFirstRedFontStyleName(int Channel, void *Name) { Chan *c = ch_get(Channel); put(Name, ""); return c ? list_first(FONTS, &c->fs_cur, Name) : 0; }
EXPORT int GetNextRedFontStyleName(int Channel, void *Name) { Chan *c = ch_get(Channel); put(Name, ""); return c ? list_next(FONTS, &c->fs_cur, Name) : 0; }
EXPORT int GetFirstRedLineStyleName(int Channel, void *Name) { Chan *c = ch_get(Channel); put(Name, ""); return c ? list_first(LSTYLES, &c->ls_cur, Name) : 0; }
EXPORT int GetNextRedLineStyleName(int Channel, void *Name) { Chan *c = ch_get(Channel); put(Name, ""); return c ? list_next(LSTYLES, &c->ls_cur, Name) : 0; }

/* ---------- redline references: index 1 on/off, 2 current ---------- */
static RRef *ref_find(Chan *c, const char *f) { char a[1024], b[1024]; to_unix(a, f, sizeof a); for (int i = 0; i < c->nrefs; i++) { to_unix(b, c->refs[i].file, sizeof b); if (!strcasecmp(a, b)) return &c->refs[i]; } return NULL; }
EXPORT int GetRedlinePath(int Channel, void *RedlinePath)
{
    Chan *c = ch_get(Channel); put(RedlinePath, ""); if (!c || !c->open) return 0;
    if (c->cfgflag[12] && c->cfgstr[12] && *c->cfgstr[12]) { put(RedlinePath, c->cfgstr[12]); return 1; }
    if (!c->file[0]) return 0;
    char d[1024]; snprintf(d, sizeof d, "%s", c->file);
    char *s = strrchr(d, '\\'), *t = strrchr(d, '/'); if (t > s) s = t;
    if (s) *s = 0; else strcpy(d, ".");
    put(RedlinePath, d); return 1;
}
EXPORT int AddRedlineReference(int Channel, const char *FileName, int CreateFlag)
{
    Chan *c = ch_get(Channel); if (!c || !c->open || !c->file[0] || !FileName || !*FileName) return 0;
    if (ref_find(c, FileName)) return -4;                         /* already referenced */
    const char *e = strrchr(FileName, '.'); if (!e || strcasecmp(e, ".red")) return -5;   /* not a redline file */
    if (!file_exists(FileName)) {
        if (!CreateFlag) return -2;
        char u[1024]; to_unix(u, FileName, sizeof u); FILE *f = fopen(u, "w"); if (!f) return -1; fclose(f);
    }
    RRef *r = GROW(c->refs, c->nrefs); snprintf(r->file, sizeof r->file, "%s", FileName); r->on = 1; r->current = 0;
    return 1;
}
EXPORT int RemoveRedlineReference(int Channel, const char *FileName, int DeleteFlag)
{
    Chan *c = ch_get(Channel); RRef *r; if (!c || !c->open || !(r = ref_find(c, FileName))) return 0;
    if (DeleteFlag) { char u[1024]; to_unix(u, r->file, sizeof u); unlink(u); }
    int cur = r->current, k = (int)(r - c->refs);
    memmove(&c->refs[k], &c->refs[k + 1], sizeof(RRef) * (c->nrefs - k - 1)); c->nrefs--;
    if (cur && c->nrefs) c->refs[0].current = 1;
    return 1;
}
EXPORT int GetFirstRedlineReference(int Channel, const char *RedlineFileName, void *ReferenceFileName)
{ Chan *c = ch_get(Channel); put(ReferenceFileName, ""); if (!c || !c->open || !c->nrefs) return 0; c->ref_cur = 0; put(ReferenceFileName, c->refs[0].file); return c->nrefs; }
EXPORT int GetNextRedlineReference(int Channel, void *ReferenceFileName)
{ Chan *c = ch_get(Channel); put(ReferenceFileName, ""); if (!c || !c->open || c->ref_cur + 1 >= c->nrefs) return 0; put(ReferenceFileName, c->refs[++c->ref_cur].file); return 1; }
EXPORT int GetRedlineFileStatus(int Channel, const char *FileName, int Index, void *Reserved)
{
    Chan *c = ch_get(Channel); RRef *r; if (!c || !c->open || !(r = ref_find(c, FileName))) return -1;
    return Index == 1 ? r->on : Index == 2 ? r->current : 0;
}
EXPORT int SetRedlineFileStatus(int Channel, const char *FileName, int PropertyIndex, int PropertyValue, const char *Reserved)
{
    Chan *c = ch_get(Channel); RRef *r; if (!c || !c->open || !(r = ref_find(c, FileName))) return 0;
    if (PropertyIndex == 1) r->on = PropertyValue != 0;
    else if (PropertyIndex == 2 && PropertyValue) { for (int i = 0; i < c->nrefs; i++) c->refs[i].current = 0; r->current = 1; r->on = 1; }
    else return 0;
    return 1;
}
/* the list is written beside the drawing as <drawing>.rrf, one reference a line: file|on|current */
EXPORT int SaveRedlineReferencesToFile(int Channel)
{
    Chan *c = ch_get(Channel); if (!c || !c->open || !c->file[0]) return 0;
    char u[1024]; to_unix(u, c->file, sizeof u); char *dot = strrchr(u, '.'); if (dot && !strchr(dot, '/')) *dot = 0;
    strncat(u, ".rrf", sizeof u - strlen(u) - 1);
    FILE *f = fopen(u, "w"); if (!f) return 0;
    for (int i = 0; i < c->nrefs; i++) fprintf(f, "%s|%d|%d\n", c->refs[i].file, c->refs[i].on, c->refs[i].current);
    fclose(f); return 1;
}

/* ---------- symbol libraries (config 27 redline, 28 link): the block definitions of a DXF file ---------- */
static int sym_path(Chan *c, int link, char *out, size_t n)
{
    const char *p = c->cfgstr[link ? 28 : 27];
    if (!p || !*p) return 0;
    to_unix(out, p, n);
    if (access(out, F_OK) != 0 && !strchr(out, '/') && c->file[0]) {     /* a bare name: beside the drawing */
        char d[1024]; to_unix(d, c->file, sizeof d); char *s = strrchr(d, '/');
        if (s) { s[1] = 0; snprintf(out, n, "%s%s", d, p); }
    }
    return 1;
}
static int sym_load(Chan *c, int link)
{
    char p[1024]; Dwg d; char (*arr)[128] = NULL; int num = 0;
    if (sym_path(c, link, p, sizeof p) && dwg_parse(p, &d)) {
        for (int i = 0; i < d.nblocks; i++) if (d.blocks[i].name[0] && d.blocks[i].name[0] != '*')
            snprintf(GROW(arr, num)[0], 128, "%s", d.blocks[i].name);
        dwg_free(&d);
    }
    if (link) { free(c->lsyms); c->lsyms = arr; c->nlsyms = num; } else { free(c->syms); c->syms = arr; c->nsyms = num; }
    return num;
}
static int sym_first(int Channel, int link, void *Name)
{
    Chan *c = ch_get(Channel); put(Name, ""); if (!c) return 0;
    int n = sym_load(c, link); if (!n) return 0;
    if (link) c->lsym_cur = 0; else c->sym_cur = 0;
    put(Name, link ? c->lsyms[0] : c->syms[0]); return n;
}
static int sym_next(int Channel, int link, void *Name)
{
    Chan *c = ch_get(Channel); put(Name, ""); if (!c) return 0;
    int *cur = link ? &c->lsym_cur : &c->sym_cur, n = link ? c->nlsyms : c->nsyms;
    if (*cur + 1 >= n) return 0;
    ++*cur; put(Name, link ? c->lsyms[*cur] : c->syms[*cur]); return 1;
}
EXPORT int GetFirstRedSymbolName(int Channel, void *Name) { return sym_first(Channel, 0, Name); }
EXPORT int GetNextRedSymbolName(int Channel, void *Name) { return sym_next(Channel, 0, Name); }
EXPORT int GetFirstLinkSymbolName(int Channel, void *Name) { return sym_first(Channel, 1, Name); }
EXPORT int GetNextLinkSymbolName(int Channel, void *Name) { return sym_next(Channel, 1, Name); }

static int sym_has(Chan *c, int link, const char *name)
{
    sym_load(c, link); int n = link ? c->nlsyms : c->nsyms;
    for (int i = 0; i < n; i++) if (!strcasecmp(link ? c->lsyms[i] : c->syms[i], S(name))) return 1;
    return 0;
}

/* rewrites the BLOCKS section: renames (newname set) or deletes (newname NULL) the block called name,
   or appends a block called newname (name NULL) */
static int sym_rewrite(Chan *c, int link, const char *name, const char *newname)
{
    char p[1024], tmp[1100], a[4096], b[4096];
    if (!sym_path(c, link, p, sizeof p)) return 0;
    FILE *f = fopen(p, "r");
    if (!f && !name) {                          /* a new library */
        f = fopen(p, "w"); if (!f) return 0;
        fprintf(f, "0\nSECTION\n2\nBLOCKS\n0\nENDSEC\n0\nEOF\n"); fclose(f); f = fopen(p, "r");
    }
    if (!f) return 0;
    snprintf(tmp, sizeof tmp, "%s.tmp", p);
    FILE *o = fopen(tmp, "w"); if (!o) { fclose(f); return 0; }
    int in_blocks = 0, in_target = 0, done = 0; char sect_next = 0;
    while (fgets(a, sizeof a, f) && fgets(b, sizeof b, f)) {
        char ca[4096], cb[4096]; snprintf(ca, sizeof ca, "%s", a); snprintf(cb, sizeof cb, "%s", b);
        char *ta = ca, *tb = cb; while (*ta == ' ') ta++; ta[strcspn(ta, "\r\n")] = 0; while (*tb == ' ') tb++; tb[strcspn(tb, "\r\n")] = 0;
        int code = atoi(ta);
        if (sect_next && code == 2) { in_blocks = !strcmp(tb, "BLOCKS"); sect_next = 0; }
        if (code == 0 && !strcmp(tb, "SECTION")) sect_next = 1;
        if (in_blocks && code == 0 && !strcmp(tb, "ENDSEC")) {
            if (!name && !done) { fprintf(o, "0\nBLOCK\n8\n0\n2\n%s\n70\n0\n10\n0.0\n20\n0.0\n30\n0.0\n3\n%s\n1\n\n0\nLINE\n8\n0\n10\n0.0\n20\n0.0\n30\n0.0\n11\n1.0\n21\n1.0\n31\n0.0\n0\nENDBLK\n8\n0\n", newname, newname); done = 1; }
            in_blocks = 0;
        }
        if (in_blocks && name) {
            if (code == 0 && !strcmp(tb, "BLOCK")) {
                long pos = ftell(f); char n1[4096], n2[4096]; int target = 0;
                while (fgets(n1, sizeof n1, f) && fgets(n2, sizeof n2, f)) {
                    char *x = n1; while (*x == ' ') x++; char *y = n2; while (*y == ' ') y++; y[strcspn(y, "\r\n")] = 0;
                    if (atoi(x) == 0) break;
                    if (atoi(x) == 2) { target = !strcasecmp(y, name); break; }
                }
                fseek(f, pos, SEEK_SET);
                in_target = target;
            }
            if (in_target) {
                if (!newname) { if (code == 0 && !strcmp(tb, "ENDBLK")) { /* skip the ENDBLK's own pairs */
                        while (fgets(a, sizeof a, f) && fgets(b, sizeof b, f)) { char *x = a; while (*x == ' ') x++; if (atoi(x) == 0) { fputs(a, o); fputs(b, o); break; } }
                        in_target = 0; done = 1; }
                    continue; }
                if ((code == 2 || code == 3) && !strcasecmp(tb, name)) { fprintf(o, "%s%s\n", a, newname); done = 1; continue; }
                if (code == 0 && !strcmp(tb, "ENDBLK")) in_target = 0;
            }
        }
        fputs(a, o); fputs(b, o);
    }
    fclose(f); fclose(o);
    if (done) rename(tmp, p); else unlink(tmp);
    return done;
}
static int sym_rename(int Channel, int link, const char *NewName, const char *OldName)
{
    Chan *c = ch_get(Channel); if (!c || !NewName || !*NewName || !sym_has(c, link, OldName) || sym_has(c, link, NewName)) return 0;
    int ok = sym_rewrite(c, link, OldName, NewName); if (ok) raise_ev(Channel, 52, 0); return ok;
}
static int sym_delete(int Channel, int link, const char *Name)
{
    Chan *c = ch_get(Channel); if (!c || !sym_has(c, link, Name)) return 0;
    int ok = sym_rewrite(c, link, Name, NULL); if (ok) raise_ev(Channel, 52, 0); return ok;
}
EXPORT int RenameRedSymbolInFile(int Channel, const char *NewSymbolName, const char *OldSymbolName) { return sym_rename(Channel, 0, NewSymbolName, OldSymbolName); }
EXPORT int RenameLinkSymbolInFile(int Channel, const char *NewSymbolName, const char *OldSymbolName) { return sym_rename(Channel, 1, NewSymbolName, OldSymbolName); }
EXPORT int DeleteRedSymbolFromFile(int Channel, const char *SymbolName) { return sym_delete(Channel, 0, SymbolName); }
EXPORT int DeleteLinkSymbolFromFile(int Channel, const char *SymbolName) { return sym_delete(Channel, 1, SymbolName); }

/* RED_CREATE_SYMBOL: a new block "Symbol<n>" in the redline symbol library */
int red_create_symbol(int Channel)
{
    Chan *c = ch_get(Channel); char n[64]; int k = 1;
    if (!c || !c->cfgstr[27] || !*c->cfgstr[27]) return 0;
    do snprintf(n, sizeof n, "Symbol%d", k++); while (sym_has(c, 0, n));
    int ok = sym_rewrite(c, 0, NULL, n); if (ok) raise_ev(Channel, 52, 0); return ok;
}

/* the extents of the symbol's block in the redline symbol file (File, or config 27's when none is given) */
static int sym_size(Chan *c, const char *File, const char *Name, double *w, double *h)
{
    char p[1024], *o = c->cfgstr[27]; Dwg d; int ok = 0;
    if (File && *File) c->cfgstr[27] = (char *)File;
    if (sym_path(c, 0, p, sizeof p) && dwg_parse(p, &d)) {
        for (int i = 0; i < d.nblocks && !ok; i++)
            if (!strcasecmp(d.blocks[i].name, S(Name))) { ok = 1; *w = d.blocks[i].x2 - d.blocks[i].x1; *h = d.blocks[i].y2 - d.blocks[i].y1; }
        dwg_free(&d);
    }
    c->cfgstr[27] = o; return ok;
}
EXPORT int GetRedSymbolSize(int Channel, const char *SymbolName, const char *SymbolFile, double *Width, double *Height)
{
    Chan *c = ch_get(Channel); double w = 0, h = 0; int ok = c && sym_size(c, SymbolFile, SymbolName, &w, &h);
    if (Width) *Width = w; if (Height) *Height = h; return ok;
}
static int sym_bitmap(int Channel, int link, const char *Name, int Width, int Height, const char *Back, intptr_t *hBitmap)
{
    Chan *c = ch_get(Channel); if (hBitmap) *hBitmap = 0;
    if (!c || !sym_has(c, link, Name)) return 0;
    intptr_t b = blank_bitmap(Width, Height, parse_color(Back, 0xFFFFFFFF));
    if (hBitmap) *hBitmap = b; return b ? 1 : 0;
}
EXPORT int GetRedSymbolBitmap(int Channel, const char *SymbolName, int Width, int Height, const char *BackColorRGB, const char *ForeColorRGB, intptr_t *hBitmap)
{ return sym_bitmap(Channel, 0, SymbolName, Width, Height, BackColorRGB, hBitmap); }
EXPORT int GetLinkSymbolBitmap(int Channel, const char *SymbolName, int Width, int Height, const char *BackColorIndexOrRGB, const char *ForeColorIndexOrRGB, intptr_t *hBitmap)
{ return sym_bitmap(Channel, 1, SymbolName, Width, Height, BackColorIndexOrRGB, hBitmap); }

/* placing a symbol (drag-drop or insert) adds a SYMBOL entity as if the user placed it */
EXPORT int InsertRedSymbol(int Channel, const char *Tag, const char *SymbolName, double SymbolScale, const char *ColorIndexOrRGB, double Rotation, int OverwritePriority)
{
    Chan *c = ch_get(Channel); if (!c || !c->open || !c->file[0] || !SymbolName || !*SymbolName) return 0;
    if (Tag && *Tag && re_find(c, Tag) && !OverwritePriority) return 0;
    red_add_entity(c, "SYMBOL", Tag, SymbolName);
    REnt *e = &c->re[c->nre - 1]; double w, h, t;
    if (sym_size(c, NULL, SymbolName, &w, &h) && SymbolScale > 0) {     /* the block's size times the scale, turned */
        if ((int)(Rotation / 90) % 2) { t = w; w = h; h = t; }
        e->x2 = e->x1 + w * SymbolScale; e->y2 = e->y1 + h * SymbolScale;
    }
    if (ColorIndexOrRGB && *ColorIndexOrRGB) setstr(&e->prop[2], ColorIndexOrRGB);
    c->st[1] = 1; raise_ev(Channel, 38, 0); raise_ev(Channel, 27, 0); return 1;
}
EXPORT int DoDragDropRedSymbol(int Channel, const char *Tag, const char *SymbolName, double SymbolScale, const char *ColorIndexOrRGB, double Rotation, int OverwritePriority)
{ return InsertRedSymbol(Channel, Tag, SymbolName, SymbolScale, ColorIndexOrRGB, Rotation, OverwritePriority); }

/* ---------- links: data types 1 caption colour, 2 text height, 3 hide caption, 4 outline (pline),
   5 link type, 6 URL, 7 caption, 12 box "x1,y1,x2,y2"; numeric types answer their value ---------- */
static Link *link_find(Chan *c, int h) { for (int i = 0; i < c->nlinks; i++) if (c->links[i].handle == h) return &c->links[i]; return NULL; }
int link_add(Chan *c, const char *url, const char *caption, double th, int color, int hide, int pline)
{
    Link *l = GROW(c->links, c->nlinks); char b[64];
    l->handle = ++c->link_seq;
    snprintf(b, sizeof b, "%d", color); l->data[1] = xstrdup(b);
    snprintf(b, sizeof b, "%g", th); l->data[2] = xstrdup(b);
    /* hide: 1 hides the outline, 2 the caption (added together); pline: the link's shape */
    l->data[3] = xstrdup(hide & 2 ? "1" : "0"); l->data[4] = xstrdup(hide & 1 ? "1" : "0");
    snprintf(b, sizeof b, "%d", pline); l->data[5] = xstrdup(b);
    l->data[6] = xstrdup(url); l->data[7] = xstrdup(caption);
    double w = c->vx2 - c->vx1, h = c->vy2 - c->vy1; int k = (c->nlinks - 1) % 8;
    l->x1 = c->vx1 + w * (0.15 + 0.1 * k); l->y1 = c->vy1 + h * (0.6 - 0.05 * k); l->x2 = l->x1 + w * 0.1; l->y2 = l->y1 + h * 0.05;
    c->cur_link = l->handle;
    return l->handle;
}
EXPORT int MakeLink(int Channel, const char *StoreString, const char *Caption, double TextHeight, int Color, int HideFlag, int PlineFlag)
{
    Chan *c = ch_get(Channel); if (!c || !c->open || !c->file[0]) return 0;
    int h = link_add(c, StoreString, Caption, TextHeight, Color, HideFlag, PlineFlag);
    c->st[2] = 1; raise_ev(Channel, 35, 0); return h;
}
EXPORT int GetLinkHandle(int Channel) { Chan *c = ch_get(Channel); return c && c->open && link_find(c, c->cur_link) ? c->cur_link : 0; }
/* find-link mode: the channel's current link is picked, as if clicked, and reported by event 57 with its handle */
EXPORT int SetFindLinkHandleMode(int Channel)
{
    Chan *c = ch_get(Channel); if (!c || !c->open) return 0;
    c->find_link_mode = 1;
    if (link_find(c, c->cur_link)) { c->find_link_mode = 0; raise_ev(Channel, 57, c->cur_link); }
    return 1;
}
EXPORT int GetLinkData(int Channel, int LinkHandle, int DataType, void *DataString)
{
    Chan *c = ch_get(Channel); Link *l; put(DataString, "");
    if (!c || !c->open || !(l = link_find(c, LinkHandle)) || DataType < 0 || DataType >= 32) return 0;
    if (DataType == 12) { char s[128]; bounds_str(s, sizeof s, l->x1, l->y1, l->x2, l->y2); put(DataString, s); return 1; }
    put(DataString, S(l->data[DataType]));
    if (DataType >= 1 && DataType <= 5) return atoi(S(l->data[DataType]));
    return l->data[DataType] && *l->data[DataType] ? 1 : 0;
}
EXPORT int SetLinkData(int Channel, int LinkHandle, int DataType, const char *DataString)
{
    Chan *c = ch_get(Channel); Link *l;
    if (!c || !c->open || !(l = link_find(c, LinkHandle)) || DataType < 0 || DataType >= 32) return 0;
    if (DataType == 12) { double a, b, d, e; if (sscanf(S(DataString), "%lf,%lf,%lf,%lf", &a, &b, &d, &e) != 4) return 0; l->x1 = a; l->y1 = b; l->x2 = d; l->y2 = e; return 1; }
    setstr(&l->data[DataType], DataString); return 1;
}
EXPORT int GetLinkString(int Channel, void *LinkString)
{ Chan *c = ch_get(Channel); Link *l; put(LinkString, ""); if (!c || !(l = link_find(c, c->cur_link))) return 0; put(LinkString, S(l->data[6])); return 1; }
EXPORT int DeleteLinkEntity(int Channel, int Handle, int EraseFlag)
{
    Chan *c = ch_get(Channel); Link *l; if (!c || !(l = link_find(c, Handle))) return 0;
    for (int j = 0; j < 32; j++) free(l->data[j]);
    int k = (int)(l - c->links); memmove(&c->links[k], &c->links[k + 1], sizeof(Link) * (c->nlinks - k - 1)); c->nlinks--;
    if (c->cur_link == Handle) c->cur_link = 0;
    return 1;
}
EXPORT int DuplicateSelectedLinks(int Channel)
{
    Chan *c = ch_get(Channel); Link *l; if (!c || !(l = link_find(c, c->cur_link))) return 0;
    Link s = *l; int h = link_add(c, s.data[6], s.data[7], atof(S(s.data[2])), atoi(S(s.data[1])), atoi(S(s.data[3])) * 2 + atoi(S(s.data[4])), atoi(S(s.data[5])));
    return h ? 1 : 0;
}
EXPORT int MoveSelectedLinks(int Channel)
{
    Chan *c = ch_get(Channel); Link *l; if (!c || !(l = link_find(c, c->cur_link))) return 0;
    double dx = (c->vx2 - c->vx1) * 0.05; l->x1 += dx; l->x2 += dx; return 1;
}
EXPORT int DoDragDropLinkSymbol(int Channel, int LinkType, const char *SymbolName, double SymbolScale, const char *ColorIndexOrRGB, double Rotation, const char *DataString, int OverwritePriority)
{
    Chan *c = ch_get(Channel); if (!c || !c->open || !c->file[0] || !SymbolName || !*SymbolName) return 0;
    int h = link_add(c, DataString, SymbolName, 0, atoi(S(ColorIndexOrRGB)), 0, 0);
    char b[16]; snprintf(b, sizeof b, "%d", LinkType); setstr(&link_find(c, h)->data[5], b);
    c->st[2] = 1; raise_ev(Channel, 35, 0); return 1;
}

/* the files opened on this channel, newest first */
EXPORT int LinkHistoryGetFirst(int Channel, void *FileName, int strlen_)
{ Chan *c = ch_get(Channel); put(FileName, ""); if (!c || !c->nhist) return 0; c->hist_cur = c->nhist - 1; put(FileName, c->hist[c->hist_cur]); return c->nhist; }
EXPORT int LinkHistoryGetNext(int Channel, void *FileName, int strlen_)
{ Chan *c = ch_get(Channel); put(FileName, ""); if (!c || c->hist_cur <= 0) return 0; put(FileName, c->hist[--c->hist_cur]); return 1; }
