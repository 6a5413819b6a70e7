/* Stand-in for fltools.dll / fltools32.dll (the suite's native helper library): settings store (FLUser*), file-type filter (FF_*), palette lookup, and the native panels and dialogs, which hold their state and draw nothing. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <dlfcn.h>
#include <dirent.h>
#include <fnmatch.h>
#include <pthread.h>
#include <sys/stat.h>
#include "win32_common.h"
#include "palette.h"

#define EXPORT __attribute__((visibility("default")))

/* GetControl kinds (the caller's index) */
enum { K_DIRTREE = 1, K_STORE_REG = 10, K_STORE_INI = 11, K_STORE_GALRINEX = 12, K_FILTER = 14, K_FTPDLG = 19, K_PANEL = 20 };
#define MAGIC 0x464C544FU
#define GALRINEX_SECTION "GALRINEX15"
#define GALRINEX_FOLDER "Dordevel Software/GalriNex V15"

/* Events the files panel raises through the host's callback (WParam; the host's FL_PANEL_EVENTS). */
enum {
    FILE_TAB_EVENT_FILE_SELCHANGE = 1, FILE_TAB_EVENT_FILE_DBLCLK = 2, FILE_TAB_EVENT_GOT_FOCUS = 3,
    FILE_TAB_EVENT_FILE_START_DRAG = 4, FILE_TAB_EVENT_FILE_END_DRAG = 5, FILE_TAB_EVENT_NEED_FILETYPES = 6,
    FILE_TAB_EVENT_FILETYPES_DROPPED = 7, FILE_TAB_EVENT_FOLDER_RT_BUTTON = 8, FILE_TAB_EVENT_KEYPRESS = 9,
    FILE_TAB_EVENT_CURDIR_CHANGED = 10
};
#define IDCANCEL 2

typedef struct { uint32_t magic; int kind; } Hdr;
typedef struct { Hdr h; char *path; char *section; } Store;
typedef struct { Hdr h; char *exts; char *mask; int preserve; } Filter;
typedef void (*TreeCB)(void *itree, intptr_t wparam, intptr_t lparam);
typedef int (*PanelCB)(void *ipan, intptr_t wparam, intptr_t lparam);
typedef struct { Hdr h; void *parent; int x, y, w, height; char *dir; TreeCB cb; intptr_t lparam; } DirTree;
typedef struct {
    Hdr h; void *parent; int x, y, w, height, visible, focus;
    char *dir; WCHAR16 *wdir; char **files; unsigned char *sel; int n, cur;
    char *linktext; PanelCB cb; intptr_t lparam;
} Panel;

static pthread_mutex_t lock = PTHREAD_RECURSIVE_MUTEX_INITIALIZER_NP;
static Filter *cur_filter;  /* the filter the files panels list through: the last one made */

static void *obj(void *p, int kind)
{
    Hdr *h = p;
    if (!h || h->magic != MAGIC) return NULL;
    if (kind == K_STORE_GALRINEX) return (h->kind >= K_STORE_REG && h->kind <= K_STORE_GALRINEX) ? h : NULL;
    return h->kind == kind ? h : NULL;
}

/* a path as this machine names it, for telling folders apart */
static char *canon(const char *p)
{
    char *w = winpath(p ? p : ""), *r = *w ? realpath(w, NULL) : NULL;
    if (!r) return w;
    free(w);
    return r;
}

static void setstr(char **dst, const char *s) { free(*dst); *dst = strdup(s ? s : ""); }

/* copy UTF-8 into a UTF-16 buffer of cap units; answers the units written */
static int put16(WCHAR16 *out, int cap, const char *s) { return out && cap > 0 ? u2w(s, out, cap) : 0; }

static int len16(const char *s)
{
    int n = 0;
    for (const unsigned char *p = (const unsigned char *)s; *p; p++)
        if ((*p & 0xC0) != 0x80) n += (*p >= 0xF0) ? 2 : 1;
    return n;
}

/* ------------------------------------------------------------------ INI files */

typedef struct { char **line; int n; int crlf; } Ini;

static void ini_read(const char *file, Ini *ini)
{
    ini->line = NULL; ini->n = 0; ini->crlf = 1;
    char *path = winpath(file);
    FILE *f = path && *path ? fopen(path, "rb") : NULL;
    free(path);
    if (!f) return;
    char *l = NULL;
    size_t cap = 0;
    ssize_t len;
    int seen = 0;
    while ((len = getline(&l, &cap, f)) >= 0) {
        char *s = l;
        if (ini->n == 0 && !strncmp(s, "\xEF\xBB\xBF", 3)) { s += 3; len -= 3; }
        if (len && s[len - 1] == '\n') {
            if (!seen) { ini->crlf = len > 1 && s[len - 2] == '\r'; seen = 1; }
            s[--len] = 0;
        }
        if (len && s[len - 1] == '\r') s[--len] = 0;
        ini->line = realloc(ini->line, sizeof(char *) * (ini->n + 1));
        ini->line[ini->n++] = strdup(s);
    }
    free(l);
    fclose(f);
}

static void ini_free(Ini *ini)
{
    for (int i = 0; i < ini->n; i++) free(ini->line[i]);
    free(ini->line);
}

static int ini_write(const char *file, Ini *ini)
{
    char *path = winpath(file);
    FILE *f = path && *path ? fopen(path, "wb") : NULL;
    free(path);
    if (!f) return 0;
    for (int i = 0; i < ini->n; i++) fprintf(f, "%s%s", ini->line[i], ini->crlf ? "\r\n" : "\n");
    return fclose(f) == 0;
}

/* 1 for the line [name] (trimmed, any case), 0 for another section line, -1 for no section line */
static int section_is(const char *l, const char *name)
{
    while (isspace((unsigned char)*l)) l++;
    if (*l != '[') return -1;
    const char *e = strchr(++l, ']');
    if (!e) return -1;
    while (l < e && isspace((unsigned char)*l)) l++;
    while (e > l && isspace((unsigned char)e[-1])) e--;
    return (size_t)(e - l) == strlen(name) && !strncasecmp(l, name, e - l);
}

/* for a key line answers the key's length and sets *val to the value start; 0 when not a key line */
static size_t key_of(const char *l, const char **key, const char **val)
{
    while (isspace((unsigned char)*l)) l++;
    if (!*l || *l == ';' || *l == '[') return 0;
    const char *eq = strchr(l, '=');
    if (!eq) return 0;
    const char *e = eq;
    while (e > l && isspace((unsigned char)e[-1])) e--;
    *key = l;
    *val = eq + 1;
    return e - l;
}

/* the line range [*from, *to) of a section's body; 0 when the section is missing */
static int ini_section(Ini *ini, const char *sec, int *from, int *to)
{
    for (int i = 0; i < ini->n; i++)
        if (section_is(ini->line[i], sec) == 1) {
            int j = i + 1;
            while (j < ini->n && section_is(ini->line[j], "") < 0) j++;
            *from = i + 1; *to = j;
            return 1;
        }
    return 0;
}

static int ini_key(Ini *ini, int from, int to, const char *key, const char **val)
{
    const char *k;
    for (int i = from; i < to; i++) {
        size_t n = key_of(ini->line[i], &k, val);
        if (n && n == strlen(key) && !strncasecmp(k, key, n)) return i;
    }
    return -1;
}

/* the value as GetPrivateProfileString gives it: trimmed, surrounding quotes removed */
static char *ini_value(const char *v)
{
    while (isspace((unsigned char)*v)) v++;
    size_t n = strlen(v);
    while (n && isspace((unsigned char)v[n - 1])) n--;
    if (n >= 2 && (v[0] == '"' || v[0] == '\'') && v[n - 1] == v[0]) { v++; n -= 2; }
    return strndup(v, n);
}

/* the value of sec/key in a file, or NULL when missing */
static char *ini_get(const char *file, const char *sec, const char *key)
{
    Ini ini;
    int a, b;
    const char *v;
    char *r = NULL;
    ini_read(file, &ini);
    if (sec && key && ini_section(&ini, sec, &a, &b) && ini_key(&ini, a, b, key, &v) >= 0) r = ini_value(v);
    ini_free(&ini);
    return r;
}

static void mkdirs(const char *file)
{
    char *p = winpath(file);
    for (char *s = p + 1; *s; s++)
        if (*s == '/') { *s = 0; mkdir(p, 0777); *s = '/'; }
    free(p);
}

/* writes sec/key=val (NULL val deletes the key); answers 1 on success */
static int ini_put(const char *file, const char *sec, const char *key, const char *val)
{
    if (!file || !*file || !sec || !key) return 0;
    Ini ini;
    int a, b, i;
    const char *v;
    ini_read(file, &ini);
    char *line = NULL;
    if (val) {
        line = malloc(strlen(key) + strlen(val) + 2);
        sprintf(line, "%s=%s", key, val);
    }
    if (ini_section(&ini, sec, &a, &b)) {
        if ((i = ini_key(&ini, a, b, key, &v)) >= 0) {
            const char *k;
            size_t n = key_of(ini.line[i], &k, &v);
            if (line) sprintf(line, "%.*s=%s", (int)n, k, val);  /* keeps the key as first written */
            free(ini.line[i]);
            if (line) ini.line[i] = line;
            else { memmove(ini.line + i, ini.line + i + 1, sizeof(char *) * (ini.n - i - 1)); ini.n--; }
            line = NULL;
        } else if (line) {
            while (b > a && !*ini.line[b - 1]) b--;
            ini.line = realloc(ini.line, sizeof(char *) * (ini.n + 1));
            memmove(ini.line + b + 1, ini.line + b, sizeof(char *) * (ini.n - b));
            ini.line[b] = line;
            ini.n++;
            line = NULL;
        }
    } else if (line) {
        ini.line = realloc(ini.line, sizeof(char *) * (ini.n + 3));
        if (ini.n && *ini.line[ini.n - 1]) ini.line[ini.n++] = strdup("");
        char *s = malloc(strlen(sec) + 3);
        sprintf(s, "[%s]", sec);
        ini.line[ini.n++] = s;
        ini.line[ini.n++] = line;
        line = NULL;
    }
    int ok = ini_write(file, &ini);
    ini_free(&ini);
    free(line);
    return ok;
}

/* ------------------------------------------------------------------ settings store */

static const char *env_or(const char *name, const char *home_rel, char *buf, size_t n)
{
    const char *e = getenv(name);
    if (e && *e) return e;
    const char *home = getenv("HOME");
    snprintf(buf, n, "%s/%s", home ? home : "", home_rel);
    return buf;
}

/* the GalriNex user settings file: galrinex.ini beside this library names the base folder */
static char *galrinex_file(void)
{
    Dl_info di;
    char *loc = NULL, buf[1024];
    if (dladdr((void *)galrinex_file, &di) && di.dli_fname) {
        char *dir = strdup(di.dli_fname), *s = strrchr(dir, '/');
        if (s) *s = 0;
        char *ini = malloc(strlen(dir) + 16);
        sprintf(ini, "%s/galrinex.ini", s ? dir : ".");
        loc = ini_get(ini, "GALRINEX", "IniLocation");
        free(ini);
        free(dir);
    }
    const char *base;
    if (loc && !strcmp(loc, "CSIDL_LOCAL_APPDATA")) base = env_or("XDG_DATA_HOME", ".local/share", buf, sizeof buf);
    else if (loc && !strcmp(loc, "CSIDL_COMMON_APPDATA")) base = "/usr/share";
    else base = env_or("XDG_CONFIG_HOME", ".config", buf, sizeof buf);
    char *r = malloc(strlen(base) + sizeof GALRINEX_FOLDER + 16);
    sprintf(r, "%s/%s/FLUser.ini", base, GALRINEX_FOLDER);
    free(loc);
    return r;
}

static Store *new_store(int kind)
{
    Store *s = calloc(1, sizeof *s);
    s->h.magic = MAGIC; s->h.kind = kind;
    s->section = strdup(GALRINEX_SECTION);
    s->path = kind == K_STORE_GALRINEX ? galrinex_file() : strdup("");
    return s;
}

static int store_put(Store *s, const char *sec, const char *key, const char *val)
{
    if (s->h.kind == K_STORE_GALRINEX) mkdirs(s->path);
    return ini_put(s->path, sec, key, val);
}

static int store_gets(Store *s, const WCHAR16 *wsec, const WCHAR16 *wkey, const WCHAR16 *wdef, WCHAR16 *out, int size)
{
    char *sec = wsec ? w2u(wsec) : strdup(s->section), *key = w2u(wkey), *def = w2u(wdef);
    char *v = ini_get(s->path, sec, key);
    int n = put16(out, size, v ? v : (def ? def : ""));
    free(v); free(sec); free(key); free(def);
    return n;
}

static int parse_int(const char *v, int def)
{
    if (!v) return def;
    while (isspace((unsigned char)*v)) v++;
    if (!*v) return def;
    const char *d = v + (*v == '-' || *v == '+');
    return (int)strtol(v, NULL, (d[0] == '0' && (d[1] == 'x' || d[1] == 'X')) ? 16 : 10);
}

static int store_geti(Store *s, const WCHAR16 *wsec, const WCHAR16 *wkey, int def)
{
    char *sec = wsec ? w2u(wsec) : strdup(s->section), *key = w2u(wkey);
    char *v = ini_get(s->path, sec, key);
    int r = parse_int(v, def);
    free(v); free(sec); free(key);
    return r;
}

static int store_write(Store *s, const WCHAR16 *wsec, const WCHAR16 *wkey, const WCHAR16 *wval)
{
    char *sec = wsec ? w2u(wsec) : strdup(s->section), *key = w2u(wkey), *val = w2u(wval);
    int r = store_put(s, sec, key, val);
    free(sec); free(key); free(val);
    return r;
}

EXPORT int FLUserGetString(void *p, const WCHAR16 *key, const WCHAR16 *def, WCHAR16 *out, int size)
{
    Store *s = obj(p, K_STORE_GALRINEX);
    if (!s) return put16(out, size, "");
    pthread_mutex_lock(&lock);
    int n = store_gets(s, NULL, key, def, out, size);
    pthread_mutex_unlock(&lock);
    return n;
}

EXPORT int FLUserGetStringInSection(void *p, const WCHAR16 *sec, const WCHAR16 *key, const WCHAR16 *def, WCHAR16 *out, int size)
{
    Store *s = obj(p, K_STORE_GALRINEX);
    if (!s) return put16(out, size, "");
    pthread_mutex_lock(&lock);
    int n = store_gets(s, sec ? sec : (const WCHAR16 *)u"", key, def, out, size);
    pthread_mutex_unlock(&lock);
    return n;
}

EXPORT int FLUserGetInt(void *p, const WCHAR16 *key, int def)
{
    Store *s = obj(p, K_STORE_GALRINEX);
    if (!s) return def;
    pthread_mutex_lock(&lock);
    int r = store_geti(s, NULL, key, def);
    pthread_mutex_unlock(&lock);
    return r;
}

EXPORT int FLUserGetIntInSection(void *p, const WCHAR16 *sec, const WCHAR16 *key, int def)
{
    Store *s = obj(p, K_STORE_GALRINEX);
    if (!s) return def;
    pthread_mutex_lock(&lock);
    int r = store_geti(s, sec ? sec : (const WCHAR16 *)u"", key, def);
    pthread_mutex_unlock(&lock);
    return r;
}

EXPORT int FLUserWriteString(void *p, const WCHAR16 *key, const WCHAR16 *val)
{
    Store *s = obj(p, K_STORE_GALRINEX);
    if (!s || !key) return 0;
    pthread_mutex_lock(&lock);
    int r = store_write(s, NULL, key, val);
    pthread_mutex_unlock(&lock);
    return r;
}

EXPORT int FLUserWriteStringToSection(void *p, const WCHAR16 *sec, const WCHAR16 *key, const WCHAR16 *val)
{
    Store *s = obj(p, K_STORE_GALRINEX);
    if (!s || !sec || !key) return 0;
    pthread_mutex_lock(&lock);
    int r = store_write(s, sec, key, val);
    pthread_mutex_unlock(&lock);
    return r;
}

EXPORT void FLUserSetSectionName(void *p, const WCHAR16 *sec)
{
    Store *s = obj(p, K_STORE_GALRINEX);
    if (!s) return;
    pthread_mutex_lock(&lock);
    free(s->section);
    s->section = sec ? w2u(sec) : strdup("");
    pthread_mutex_unlock(&lock);
}

EXPORT void FLUserSetProfilePath(void *p, const WCHAR16 *path)
{
    Store *s = obj(p, K_STORE_GALRINEX);
    if (!s) return;
    pthread_mutex_lock(&lock);
    free(s->path);
    s->path = path ? w2u(path) : strdup("");
    pthread_mutex_unlock(&lock);
}

/* the caller's buffer holds 256 characters */
EXPORT int FLUserGetProfilePath(void *p, WCHAR16 *out)
{
    Store *s = obj(p, K_STORE_GALRINEX);
    if (!s) return put16(out, 1, "");
    pthread_mutex_lock(&lock);
    int n = put16(out, 256, s->path);
    pthread_mutex_unlock(&lock);
    return n;
}

static void xml_text(char **buf, size_t *len, const char *s)
{
    for (const unsigned char *p = (const unsigned char *)s; *p; p++) {
        const char *rep = NULL;
        char one[2] = { (char)*p, 0 };
        switch (*p) {
        case '&': rep = "&amp;"; break;
        case '<': rep = "&lt;"; break;
        case '>': rep = "&gt;"; break;
        case '"': rep = "&quot;"; break;
        case '\'': rep = "&apos;"; break;
        default: if (*p < 0x20 && *p != '\t') continue; rep = one;
        }
        size_t n = strlen(rep);
        *buf = realloc(*buf, *len + n + 1);
        memcpy(*buf + *len, rep, n + 1);
        *len += n;
    }
}

static void append(char **buf, size_t *len, const char *s)
{
    size_t n = strlen(s);
    *buf = realloc(*buf, *len + n + 1);
    memcpy(*buf + *len, s, n + 1);
    *len += n;
}

/* The entries of the store's section as <INI><E><K>key</K><V>value</V></E>...</INI>. With size 0
   (or no buffer) it answers the characters needed, terminator included; else it fills the buffer
   and answers the characters written. No entries answer 0. */
static int total_entries(Store *s, const char *section, WCHAR16 *out, int size);

EXPORT int FLUserGetTotalIniEntries(void *p, WCHAR16 *out, int size)
{
    Store *s = obj(p, K_STORE_GALRINEX);
    if (!s) return 0;
    return total_entries(s, s->section, out, size);
}

/* The same, for a section named by the caller. */
EXPORT int FLUserGetTotalIniEntriesInSection(void *p, const WCHAR16 *wsection, WCHAR16 *out, int size)
{
    Store *s = obj(p, K_STORE_GALRINEX);
    if (!s || !wsection) return 0;
    char *section = w2u(wsection);
    int r = total_entries(s, section, out, size);
    free(section);
    return r;
}

static int total_entries(Store *s, const char *section, WCHAR16 *out, int size)
{
    pthread_mutex_lock(&lock);
    Ini ini;
    int a, b, count = 0;
    char *xml = NULL;
    size_t len = 0;
    ini_read(s->path, &ini);
    append(&xml, &len, "<INI>");
    if (ini_section(&ini, section, &a, &b))
        for (int i = a; i < b; i++) {
            const char *k, *v;
            size_t n = key_of(ini.line[i], &k, &v);
            if (!n) continue;
            char *key = strndup(k, n), *val = ini_value(v);
            append(&xml, &len, "<E><K>");
            xml_text(&xml, &len, key);
            append(&xml, &len, "</K><V>");
            xml_text(&xml, &len, val);
            append(&xml, &len, "</V></E>");
            free(key); free(val);
            count++;
        }
    append(&xml, &len, "</INI>");
    ini_free(&ini);
    int r = 0;
    if (count) r = (out && size > 0) ? put16(out, size, xml) : len16(xml) + 1;
    free(xml);
    pthread_mutex_unlock(&lock);
    return r;
}

/* Writes the whole store (every section of its file) to another file; 1 on success. */
EXPORT int FLUserWriteSelfToFileByName(void *p, const WCHAR16 *wfile)
{
    Store *s = obj(p, K_STORE_GALRINEX);
    if (!s || !wfile) return 0;
    pthread_mutex_lock(&lock);
    char *file = w2u(wfile);
    Ini ini;
    ini_read(s->path, &ini);
    int r = *file ? ini_write(file, &ini) : 0;
    ini_free(&ini);
    free(file);
    pthread_mutex_unlock(&lock);
    return r;
}

/* ------------------------------------------------------------------ file-type filter */

static Filter *new_filter(void)
{
    Filter *f = calloc(1, sizeof *f);
    f->h.magic = MAGIC; f->h.kind = K_FILTER;
    char *file = galrinex_file();
    char *v;
    f->exts = (v = ini_get(file, GALRINEX_SECTION, "FileTypes")) ? v : strdup(".*");
    f->mask = (v = ini_get(file, GALRINEX_SECTION, "FileMask")) ? v : strdup("");
    v = ini_get(file, GALRINEX_SECTION, "PreserveCase");
    f->preserve = parse_int(v, 0) == 1;
    free(v);
    free(file);
    cur_filter = f;
    return f;
}

EXPORT int FF_PreserveCase(void *p)
{
    Filter *f = obj(p, K_FILTER);
    return f ? f->preserve : 0;
}

EXPORT void FF_SetPreserveCase(void *p, int on)
{
    Filter *f = obj(p, K_FILTER);
    if (f) f->preserve = on ? 1 : 0;
}

/* the caller's buffer holds 500 characters */
EXPORT void FF_GetExtensionList(void *p, WCHAR16 *out)
{
    Filter *f = obj(p, K_FILTER);
    pthread_mutex_lock(&lock);
    put16(out, 500, f ? f->exts : "");
    pthread_mutex_unlock(&lock);
}

EXPORT void FF_SetExtensionList(void *p, const char *list)
{
    Filter *f = obj(p, K_FILTER);
    if (!f) return;
    pthread_mutex_lock(&lock);
    setstr(&f->exts, list);
    pthread_mutex_unlock(&lock);
}

EXPORT void FF_SetFileMask(void *p, const char *mask)
{
    Filter *f = obj(p, K_FILTER);
    if (!f) return;
    pthread_mutex_lock(&lock);
    setstr(&f->mask, mask);
    pthread_mutex_unlock(&lock);
}

/* the caller's buffer holds 256 characters */
EXPORT void FF_GetFileMask(void *p, WCHAR16 *out)
{
    Filter *f = obj(p, K_FILTER);
    pthread_mutex_lock(&lock);
    put16(out, 256, f ? f->mask : "");
    pthread_mutex_unlock(&lock);
}

/* saves the list, mask and preserve-case flag into the GalriNex settings the next filter loads */
EXPORT int FF_SaveFileTypes(void *p)
{
    Filter *f = obj(p, K_FILTER);
    if (!f) return 0;
    pthread_mutex_lock(&lock);
    char *file = galrinex_file();
    mkdirs(file);
    int r = ini_put(file, GALRINEX_SECTION, "FileTypes", f->exts)
        & ini_put(file, GALRINEX_SECTION, "FileMask", f->mask)
        & ini_put(file, GALRINEX_SECTION, "PreserveCase", f->preserve ? "1" : "0");
    free(file);
    pthread_mutex_unlock(&lock);
    return r;
}

/* native dialog: not shown, answers as cancelled */
EXPORT int FF_FileTypeDlg(void *p, int hwnd, int x, int y) { return IDCANCEL; }

static int filter_all(const char *exts)
{
    if (!exts || !*exts) return 1;
    char *l = strdup(exts), *save = NULL;
    int all = 0;
    for (char *e = strtok_r(l, "|;,", &save); e; e = strtok_r(NULL, "|;,", &save))
        if (!strcmp(e, ".*") || !strcmp(e, "*") || !strcmp(e, "*.*")) all = 1;
    free(l);
    return all;
}

/* a file name passes when it matches the mask (empty: any) and one of the extensions */
static int filter_pass(const char *name)
{
    const char *mask = cur_filter ? cur_filter->mask : "";
    const char *exts = cur_filter ? cur_filter->exts : ".*";
    if (mask && *mask && fnmatch(mask, name, FNM_CASEFOLD)) {
        char *base = strdup(name), *dot = strrchr(base, '.');
        if (dot && !strchr(mask, '.')) *dot = 0;
        int no = fnmatch(mask, base, FNM_CASEFOLD);
        free(base);
        if (no) return 0;
    }
    if (filter_all(exts)) return 1;
    char *l = strdup(exts), *save = NULL;
    int ok = 0;
    for (char *e = strtok_r(l, "|;,", &save); e && !ok; e = strtok_r(NULL, "|;,", &save)) {
        char pat[512];
        while (*e == ' ') e++;
        snprintf(pat, sizeof pat, "%s%s", *e == '*' ? "" : (*e == '.' ? "*" : "*."), e);
        ok = !fnmatch(pat, name, FNM_CASEFOLD);
    }
    free(l);
    return ok;
}

/* ------------------------------------------------------------------ palette */

static void color_info(int i, WCHAR16 *rgb, WCHAR16 *name)
{
    char s[32];
    snprintf(s, sizeof s, "%d,%d,%d", FL_PALETTE[i][0], FL_PALETTE[i][1], FL_PALETTE[i][2]);
    if (rgb) u2w(s, rgb, 16);
    if (FL_COLOR_NAMES[i]) snprintf(s, sizeof s, "%s", FL_COLOR_NAMES[i]);
    else snprintf(s, sizeof s, "Color %d", i);
    if (name) u2w(s, name, 16);
}

EXPORT int GetColorInfo2(int index, WCHAR16 *rgb, WCHAR16 *name)
{
    if (index < 0 || index > 255) {
        if (rgb) rgb[0] = 0;
        if (name) name[0] = 0;
        return 0;
    }
    color_info(index, rgb, name);
    return 1;
}

/* popup picker: not shown, answers the colour it was given */
EXPORT int GetPaletteIndex2(void *hwnd, int x, int y, int *color, WCHAR16 *rgb, WCHAR16 *name)
{
    return GetColorInfo2(color ? *color : -1, rgb, name);
}

/* ------------------------------------------------------------------ directory tree */

EXPORT void DirTreeCreateWnd(void *p, int x, int y, int w, int h, void *parent)
{
    DirTree *t = obj(p, K_DIRTREE);
    if (!t) return;
    t->parent = parent; t->x = x; t->y = y; t->w = w; t->height = h;
}

EXPORT void DirTreeSetPos(void *p, int x, int y, int w, int h)
{
    DirTree *t = obj(p, K_DIRTREE);
    if (!t) return;
    t->x = x; t->y = y; t->w = w; t->height = h;
}

EXPORT void DirTreeSetTreeCallBack(void *p, TreeCB cb, int lparam)
{
    DirTree *t = obj(p, K_DIRTREE);
    if (!t) return;
    t->cb = cb; t->lparam = lparam;
}

/* Selecting another folder raises the tree callback (WParam 1: an item is selected); an empty
   path clears the selection quietly, as the tree then selects nothing. */
EXPORT void DirTreeSetCurrentDir(void *p, const char *path)
{
    DirTree *t = obj(p, K_DIRTREE);
    if (!t) return;
    pthread_mutex_lock(&lock);
    const char *np = path ? path : "";
    char *a = canon(t->dir), *b = canon(np);
    int changed = *np && strcmp(a, b) != 0;
    free(a); free(b);
    setstr(&t->dir, np);
    TreeCB cb = t->cb;
    intptr_t lp = t->lparam;
    pthread_mutex_unlock(&lock);
    if (changed && cb) cb(t, 1, lp);
}

/* the caller's buffer holds 256 characters */
EXPORT void DirTreeGetCurrentDir(void *p, WCHAR16 *out)
{
    DirTree *t = obj(p, K_DIRTREE);
    pthread_mutex_lock(&lock);
    put16(out, 256, t && t->dir ? t->dir : "");
    pthread_mutex_unlock(&lock);
}

/* ------------------------------------------------------------------ files panel */

static int cmp_name(const void *a, const void *b) { return strcasecmp(*(char *const *)a, *(char *const *)b); }

/* re-reads the current folder through the filter; keeps the selection by name */
static void panel_list(Panel *pn)
{
    char **old = pn->files;
    unsigned char *oldsel = pn->sel;
    int oldn = pn->n;
    char *curname = pn->cur >= 0 && pn->cur < oldn ? old[pn->cur] : NULL;
    pn->files = NULL; pn->sel = NULL; pn->n = 0; pn->cur = -1;
    char *dir = winpath(pn->dir ? pn->dir : "");
    DIR *d = *dir ? opendir(dir) : NULL;
    struct dirent *de;
    while (d && (de = readdir(d))) {
        if (de->d_name[0] == '.') continue;
        char *full = malloc(strlen(dir) + strlen(de->d_name) + 2);
        sprintf(full, "%s/%s", dir, de->d_name);
        struct stat st;
        int isfile = stat(full, &st) == 0 && S_ISREG(st.st_mode);
        free(full);
        if (!isfile || !filter_pass(de->d_name)) continue;
        pn->files = realloc(pn->files, sizeof(char *) * (pn->n + 1));
        pn->files[pn->n++] = strdup(de->d_name);
    }
    if (d) closedir(d);
    free(dir);
    if (pn->n) qsort(pn->files, pn->n, sizeof(char *), cmp_name);
    pn->sel = calloc(pn->n + 1, 1);
    for (int i = 0; i < pn->n; i++)
        for (int j = 0; j < oldn; j++)
            if (oldsel[j] && !strcmp(old[j], pn->files[i])) pn->sel[i] = 1;
    for (int i = 0; curname && i < pn->n; i++)
        if (!strcmp(curname, pn->files[i])) pn->cur = i;
    for (int j = 0; j < oldn; j++) free(old[j]);
    free(old);
    free(oldsel);
}

static void panel_clear_sel(Panel *pn)
{
    if (pn->n) memset(pn->sel, 0, pn->n);
    pn->cur = -1;
}

/* sets the folder (held with a trailing separator); answers 1 when it changed */
static int panel_setdir(Panel *pn, const char *dir)
{
    size_t n = strlen(dir);
    char sep = (strchr(dir, '\\') && !strchr(dir, '/')) ? '\\' : '/';
    char *nd = malloc(n + 2);
    memcpy(nd, dir, n + 1);
    if (n && nd[n - 1] != '/' && nd[n - 1] != '\\') { nd[n] = sep; nd[n + 1] = 0; }
    char *a = canon(pn->dir), *b = canon(nd);
    int changed = strcmp(a, b) != 0;
    free(a); free(b);
    free(pn->dir);
    pn->dir = nd;
    free(pn->wdir);
    pn->wdir = malloc(sizeof(WCHAR16) * (len16(nd) + 1));
    u2w(nd, pn->wdir, len16(nd) + 1);
    if (changed) {
        for (int j = 0; j < pn->n; j++) free(pn->files[j]);
        free(pn->files); free(pn->sel);
        pn->files = NULL; pn->sel = NULL; pn->n = 0; pn->cur = -1;
    }
    panel_list(pn);
    return changed;
}

static int panel_raise(Panel *pn, int event, intptr_t lparam)
{
    PanelCB cb = pn->cb;
    return cb ? cb(pn, event, lparam) : 0;
}

EXPORT void FilesPanelCreate(void *p, void *parent, int x, int y, int w, int h)
{
    Panel *pn = obj(p, K_PANEL);
    if (!pn) return;
    pn->parent = parent; pn->x = x; pn->y = y; pn->w = w; pn->height = h;
}

EXPORT void FilesPanelSetPos(void *p, int x, int y, int w, int h)
{
    Panel *pn = obj(p, K_PANEL);
    if (!pn) return;
    pn->x = x; pn->y = y; pn->w = w; pn->height = h;
}

EXPORT void FilesPanelShow(void *p)
{
    Panel *pn = obj(p, K_PANEL);
    if (pn) pn->visible = 1;
}

EXPORT void FilesPanelHide(void *p)
{
    Panel *pn = obj(p, K_PANEL);
    if (pn) pn->visible = 0;
}

/* the panel stops being one: later calls on it do nothing, and it raises no more events */
EXPORT void FilesPanelFree(void *p)
{
    Panel *pn = obj(p, K_PANEL);
    if (!pn) return;
    pthread_mutex_lock(&lock);
    pn->h.magic = 0;
    pn->cb = NULL;
    pthread_mutex_unlock(&lock);
}

EXPORT void FilesPanelSetFocus(void *p)
{
    Panel *pn = obj(p, K_PANEL);
    if (pn) pn->focus = 1;
}

EXPORT void FilesPanelSetParentEventCallback(void *p, PanelCB cb, intptr_t lparam)
{
    Panel *pn = obj(p, K_PANEL);
    if (!pn) return;
    pn->cb = cb; pn->lparam = lparam;
}

/* a change of folder raises FILE_TAB_EVENT_CURDIR_CHANGED (lParam: the new folder, UTF-16) */
EXPORT void FilesPanelSetCurDir(void *p, const WCHAR16 *wdir)
{
    Panel *pn = obj(p, K_PANEL);
    if (!pn || !wdir) return;
    char *dir = w2u(wdir);
    pthread_mutex_lock(&lock);
    int changed = panel_setdir(pn, dir);
    pthread_mutex_unlock(&lock);
    free(dir);
    if (changed) panel_raise(pn, FILE_TAB_EVENT_CURDIR_CHANGED, (intptr_t)pn->wdir);
}

/* goes to the file's folder (raising CURDIR_CHANGED when it changes) and selects the file alone */
EXPORT void FilesPanelSetFullPath(void *p, const WCHAR16 *wpath)
{
    Panel *pn = obj(p, K_PANEL);
    if (!pn || !wpath) return;
    char *path = w2u(wpath);
    char *s1 = strrchr(path, '/'), *s2 = strrchr(path, '\\'), *s = s1 > s2 ? s1 : s2;
    const char *name = s ? s + 1 : path;
    char *dir = s ? strndup(path, s - path + 1) : strdup("");
    pthread_mutex_lock(&lock);
    int changed = panel_setdir(pn, dir);
    panel_clear_sel(pn);
    for (int i = 0; i < pn->n; i++)
        if (!strcasecmp(pn->files[i], name) && (pn->cur < 0 || !strcmp(pn->files[i], name))) {
            if (pn->cur >= 0) pn->sel[pn->cur] = 0;
            pn->sel[i] = 1; pn->cur = i;
        }
    pthread_mutex_unlock(&lock);
    free(dir); free(path);
    if (changed) panel_raise(pn, FILE_TAB_EVENT_CURDIR_CHANGED, (intptr_t)pn->wdir);
}

EXPORT void FilesPanelGetCurDir(void *p, WCHAR16 *out, int maxlen)
{
    Panel *pn = obj(p, K_PANEL);
    pthread_mutex_lock(&lock);
    put16(out, maxlen + 1, pn && pn->dir ? pn->dir : "");
    pthread_mutex_unlock(&lock);
}

EXPORT intptr_t FilesPanelGetCount(void *p)
{
    Panel *pn = obj(p, K_PANEL);
    return pn ? pn->n : 0;
}

/* the caller's buffer holds 256 characters; answers the length, -1 for no such item */
EXPORT intptr_t FilesPanelGetText(void *p, int index, WCHAR16 *out)
{
    Panel *pn = obj(p, K_PANEL);
    pthread_mutex_lock(&lock);
    intptr_t r = -1;
    if (pn && index >= 0 && index < pn->n) r = put16(out, 256, pn->files[index]);
    else put16(out, 1, "");
    pthread_mutex_unlock(&lock);
    return r;
}

EXPORT intptr_t FilesPanelGetSel(void *p, int index)
{
    Panel *pn = obj(p, K_PANEL);
    if (!pn || index < 0 || index >= pn->n) return -1;
    return pn->sel[index];
}

/* selects (tf 1) or deselects item index; index -1 means every item */
EXPORT void FilesPanelSetSel(void *p, int index, int tf)
{
    Panel *pn = obj(p, K_PANEL);
    if (!pn) return;
    pthread_mutex_lock(&lock);
    if (index == -1) {
        if (pn->n) memset(pn->sel, tf ? 1 : 0, pn->n);
        pn->cur = tf && pn->n ? 0 : -1;
    } else if (index >= 0 && index < pn->n) {
        pn->sel[index] = tf ? 1 : 0;
        if (tf) pn->cur = index;
        else if (pn->cur == index) {
            pn->cur = -1;
            for (int i = 0; i < pn->n && pn->cur < 0; i++) if (pn->sel[i]) pn->cur = i;
        }
    }
    pthread_mutex_unlock(&lock);
}

EXPORT intptr_t FilesPanelGetCurSel(void *p)
{
    Panel *pn = obj(p, K_PANEL);
    return pn ? pn->cur : -1;
}

EXPORT intptr_t FilesPanelGetSelCount(void *p)
{
    Panel *pn = obj(p, K_PANEL);
    int c = 0;
    for (int i = 0; pn && i < pn->n; i++) c += pn->sel[i];
    return c;
}

/* The selected names as "a.dwg|b.dwg|". With no buffer it answers the characters needed
   (terminator included); else it fills the buffer and answers the characters written. */
EXPORT int FilesPanelGetCurFileSel(void *p, WCHAR16 *out)
{
    Panel *pn = obj(p, K_PANEL);
    if (!pn) return out ? put16(out, 1, "") : 1;
    pthread_mutex_lock(&lock);
    size_t len = 0;
    char *s = strdup("");
    for (int i = 0; i < pn->n; i++)
        if (pn->sel[i]) {
            append(&s, &len, pn->files[i]);
            append(&s, &len, "|");
        }
    int r = out ? put16(out, len16(s) + 1, s) : len16(s) + 1;
    free(s);
    pthread_mutex_unlock(&lock);
    return r;
}

EXPORT void FilesPanelRefreshFileList(void *p)
{
    Panel *pn = obj(p, K_PANEL);
    if (!pn) return;
    pthread_mutex_lock(&lock);
    panel_list(pn);
    pthread_mutex_unlock(&lock);
}

EXPORT void FilesPanelRefreshDirTree(void *p)
{
    FilesPanelRefreshFileList(p);
}

/* the link naming the file types listed: "All Files" or the extensions */
EXPORT void FilesPanelSetFileTypeLinkText(void *p)
{
    Panel *pn = obj(p, K_PANEL);
    if (!pn) return;
    pthread_mutex_lock(&lock);
    const char *exts = cur_filter ? cur_filter->exts : ".*";
    if (filter_all(exts)) setstr(&pn->linktext, "All Files");
    else {
        setstr(&pn->linktext, exts);
        for (char *c = pn->linktext; *c; c++) if (*c == '|') *c = ',';
    }
    pthread_mutex_unlock(&lock);
}

/* A key sent to the list: Up/Down/Home/End move the selection (FILE_SELCHANGE), Enter and Delete
   go to the host as FILE_TAB_EVENT_KEYPRESS with the key code in lParam. */
EXPORT void FilesPanelPostMessage(void *p, int msg, intptr_t wparam, intptr_t lparam)
{
    Panel *pn = obj(p, K_PANEL);
    if (!pn || msg != 0x100) return;
    int key = (int)wparam, event = 0;
    intptr_t lp = 0;
    pthread_mutex_lock(&lock);
    if (key == 13 || key == 46) { event = FILE_TAB_EVENT_KEYPRESS; lp = key; }
    else if ((key == 38 || key == 40 || key == 36 || key == 35) && pn->n) {
        int i = pn->cur;
        if (key == 38) i = i > 0 ? i - 1 : 0;
        else if (key == 40) i = i < pn->n - 1 ? i + 1 : pn->n - 1;
        else if (key == 36) i = 0;
        else i = pn->n - 1;
        panel_clear_sel(pn);
        pn->sel[i] = 1; pn->cur = i;
        event = FILE_TAB_EVENT_FILE_SELCHANGE;
    }
    pthread_mutex_unlock(&lock);
    if (event) panel_raise(pn, event, lp);
}

/* ------------------------------------------------------------------ dialogs, shortcut, factory */

/* native dialog: not shown, answers as closed with no change */
EXPORT intptr_t FTPSitesDlgRun(void *p, void *parent) { return IDCANCEL; }

static void put_le(FILE *f, uint32_t v, int bytes) { for (int i = 0; i < bytes; i++) fputc((v >> (8 * i)) & 0xFF, f); }

static void put_lnkstr(FILE *f, const char *s)
{
    int n = len16(s);
    WCHAR16 *w = malloc(sizeof(WCHAR16) * (n + 1));
    u2w(s, w, n + 1);
    put_le(f, n, 2);
    for (int i = 0; i < n; i++) put_le(f, w[i], 2);
    free(w);
}

/* Writes a Windows shell link (.lnk) naming the target (relative-path and working-directory
   strings), the arguments and the description. Answers S_OK (0), or E_FAIL. */
EXPORT int CreateShortCut(const char *target, const char *args, const char *file, const char *desc)
{
    if (!target || !file) return (int)0x80004005;
    char *path = winpath(file);
    FILE *f = *path ? fopen(path, "wb") : NULL;
    free(path);
    if (!f) return (int)0x80004005;
    static const unsigned char clsid[16] = { 0x01, 0x14, 0x02, 0x00, 0x00, 0x00, 0x00, 0x00, 0xC0, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x46 };
    enum { HasName = 0x4, HasRelativePath = 0x8, HasWorkingDir = 0x10, HasArguments = 0x20, IsUnicode = 0x80 };
    uint32_t flags = HasRelativePath | HasWorkingDir | IsUnicode | (desc && *desc ? HasName : 0) | (args && *args ? HasArguments : 0);
    put_le(f, 0x4C, 4);
    fwrite(clsid, 1, 16, f);
    put_le(f, flags, 4);
    put_le(f, 0x20, 4);                        /* FILE_ATTRIBUTE_ARCHIVE */
    for (int i = 0; i < 6; i++) put_le(f, 0, 4); /* times */
    put_le(f, 0, 4);                           /* file size */
    put_le(f, 0, 4);                           /* icon index */
    put_le(f, 1, 4);                           /* SW_SHOWNORMAL */
    put_le(f, 0, 2);                           /* hot key */
    put_le(f, 0, 2); put_le(f, 0, 4); put_le(f, 0, 4);
    char *dir = strdup(target), *s1 = strrchr(dir, '/'), *s2 = strrchr(dir, '\\'), *s = s1 > s2 ? s1 : s2;
    if (s) *s = 0; else dir[0] = 0;
    if (flags & HasName) put_lnkstr(f, desc);
    put_lnkstr(f, target);
    put_lnkstr(f, dir);
    if (flags & HasArguments) put_lnkstr(f, args);
    put_le(f, 0, 4);                           /* terminal block */
    free(dir);
    return fclose(f) == 0 ? 0 : (int)0x80004005;
}

/* a new object of the asked kind on every call; 0 for a kind the library does not make */
EXPORT void *GetControl(int index)
{
    Hdr *h = NULL;
    pthread_mutex_lock(&lock);
    switch (index) {
    case K_STORE_REG: case K_STORE_INI: case K_STORE_GALRINEX:
        h = &new_store(index)->h;
        break;
    case K_FILTER:
        h = &new_filter()->h;
        break;
    case K_DIRTREE: {
        DirTree *t = calloc(1, sizeof *t);
        h = &t->h;
        break;
    }
    case K_PANEL: {
        Panel *pn = calloc(1, sizeof *pn);
        pn->cur = -1;
        h = &pn->h;
        break;
    }
    case K_FTPDLG:
        h = calloc(1, sizeof *h);
        break;
    }
    if (h) { h->magic = MAGIC; h->kind = index; }
    pthread_mutex_unlock(&lock);
    return h;
}
