/* Stand-in for kernel32.dll (Windows): INI profile files, LoadLibrary/FreeLibrary/GetLastError, GetWindowsDirectory, global atoms, GetDriveType/GetVolumeInformation. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <errno.h>
#include <dlfcn.h>
#include <pthread.h>
#include <unistd.h>
#include <limits.h>
#include <mntent.h>
#include <sys/stat.h>
#include <sys/statvfs.h>
#include "win32_common.h"

#define EXPORT __attribute__((visibility("default")))
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_PATH_NOT_FOUND 3
#define ERROR_INVALID_HANDLE 6
#define ERROR_INVALID_PARAMETER 87
#define ERROR_MOD_NOT_FOUND 126

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static __thread int last_error;

/* SetLastError: kept for GetLastError, and in errno, which Mono reads for Marshal.GetLastWin32Error. */
static void set_error(int e) { last_error = e; errno = e; }

EXPORT int GetLastError(void) { return last_error; }
EXPORT void SetLastError(int e) { set_error(e); }

/* ------------------------------------------------------------------ Windows directory */

/* The Windows folder: $WINDIR when set, else ~/.local/share/Windows, made on first ask. */
static const char *windir(void)
{
    static char dir[PATH_MAX];
    const char *w = getenv("WINDIR");
    if (w && *w) snprintf(dir, sizeof dir, "%s", w);
    else {
        const char *h = getenv("HOME");
        snprintf(dir, sizeof dir, "%s/.local/share/Windows", h && *h ? h : "/tmp");
    }
    char tmp[PATH_MAX];
    snprintf(tmp, sizeof tmp, "%s", dir);
    for (char *p = tmp + 1; *p; p++)
        if (*p == '/') { *p = 0; mkdir(tmp, 0755); *p = '/'; }
    mkdir(tmp, 0755);
    return dir;
}

/* Returns the length; when the buffer is too small, the size needed (NUL included), as Windows does. */
EXPORT int GetWindowsDirectoryA(char *buf, int size)
{
    const char *d = windir();
    int n = (int)strlen(d);
    if (!buf || size <= n) return n + 1;
    return u2a(d, buf, size);
}
EXPORT int GetWindowsDirectory(char *buf, int size) { return GetWindowsDirectoryA(buf, size); }
EXPORT int GetWindowsDirectoryW(WCHAR16 *buf, int size)
{
    const char *d = windir();
    WCHAR16 tmp[PATH_MAX];
    int n = u2w(d, tmp, PATH_MAX);
    if (!buf || size <= n) return n + 1;
    memcpy(buf, tmp, (n + 1) * sizeof(WCHAR16));
    return n;
}

/* ------------------------------------------------------------------ INI files */

/* The file's path: a bare name lives in the Windows folder, as on Windows. */
static char *ini_path(const char *file)
{
    if (!file) return NULL;
    if (!strchr(file, '/') && !strchr(file, '\\')) {
        const char *d = windir();
        char *full = malloc(strlen(d) + strlen(file) + 2);
        sprintf(full, "%s/%s", d, file);
        char *r = winpath(full);
        free(full);
        return r;
    }
    return winpath(file);
}

typedef struct { char **line; int n; int crlf; } Ini;

static void ini_read(const char *path, Ini *ini)
{
    ini->line = NULL; ini->n = 0; ini->crlf = 1;
    FILE *f = fopen(path, "rb");
    if (!f) return;
    char *l = NULL;
    size_t cap = 0;
    ssize_t len;
    int seen = 0;
    while ((len = getline(&l, &cap, f)) >= 0) {
        if (len && l[len - 1] == '\n') {
            if (!seen) { ini->crlf = len > 1 && l[len - 2] == '\r'; seen = 1; }
            l[--len] = 0;
        }
        if (len && l[len - 1] == '\r') l[--len] = 0;
        ini->line = realloc(ini->line, sizeof(char *) * (ini->n + 1));
        ini->line[ini->n++] = strdup(l);
    }
    free(l);
    fclose(f);
}

static void ini_free(Ini *ini)
{
    for (int i = 0; i < ini->n; i++) free(ini->line[i]);
    free(ini->line);
}

static int ini_write(const char *path, Ini *ini)
{
    FILE *f = fopen(path, "wb");
    if (!f) return 0;
    for (int i = 0; i < ini->n; i++) fprintf(f, "%s%s", ini->line[i], ini->crlf ? "\r\n" : "\n");
    return fclose(f) == 0;
}

static char *trim(char *s)
{
    while (*s == ' ' || *s == '\t') s++;
    char *e = s + strlen(s);
    while (e > s && (e[-1] == ' ' || e[-1] == '\t')) *--e = 0;
    return s;
}

/* Section name of a "[name]" line into out (trimmed), or 0 when the line is no section header. */
static int is_section(const char *line, char *out, size_t cap)
{
    const char *p = line;
    while (*p == ' ' || *p == '\t') p++;
    if (*p != '[') return 0;
    const char *e = strchr(p, ']');
    if (!e) return 0;
    char tmp[1024];
    size_t n = (size_t)(e - p - 1);
    if (n >= sizeof tmp) n = sizeof tmp - 1;
    memcpy(tmp, p + 1, n);
    tmp[n] = 0;
    snprintf(out, cap, "%s", trim(tmp));
    return 1;
}

/* Key of a "key=value" line into out (trimmed) and the value's start, or 0 for other lines. */
static int is_key(const char *line, char *out, size_t cap, const char **val)
{
    const char *p = line;
    while (*p == ' ' || *p == '\t') p++;
    if (*p == ';' || *p == '[' || !*p) return 0;
    const char *eq = strchr(p, '=');
    if (!eq) return 0;
    char tmp[1024];
    size_t n = (size_t)(eq - p);
    if (n >= sizeof tmp) n = sizeof tmp - 1;
    memcpy(tmp, p, n);
    tmp[n] = 0;
    snprintf(out, cap, "%s", trim(tmp));
    if (val) *val = eq + 1;
    return 1;
}

/* Index of the section's header line, or -1. */
static int find_section(Ini *ini, const char *sec)
{
    char name[1024];
    for (int i = 0; i < ini->n; i++)
        if (is_section(ini->line[i], name, sizeof name) && ci_cmp(name, sec) == 0) return i;
    return -1;
}

/* Index of the key's line within the section starting at s, or -1; *end gets the section's end. */
static int find_key(Ini *ini, int s, const char *key, int *end)
{
    char name[1024];
    int i, found = -1;
    for (i = s + 1; i < ini->n; i++) {
        if (is_section(ini->line[i], name, sizeof name)) break;
        if (found < 0 && is_key(ini->line[i], name, sizeof name, NULL) && ci_cmp(name, key) == 0) found = i;
    }
    if (end) *end = i;
    return found;
}

/* Appends s plus a NUL to a double-NUL list in out; keeps to cap as Windows does. */
static void list_add(char *out, int cap, int *n, const char *s)
{
    int l = (int)strlen(s);
    if (*n + l + 2 > cap) l = cap - *n - 2;
    if (l < 0) return;
    memcpy(out + *n, s, l);
    *n += l;
    out[(*n)++] = 0;
    out[*n] = 0;
}

/* GetPrivateProfileString on UTF-8 strings; out is a UTF-8 buffer of size bytes. */
static int profile_get(const char *sec, const char *key, const char *def, char *out, int size, const char *file)
{
    if (!out || size <= 0) return 0;
    out[0] = 0;
    char *path = ini_path(file);
    Ini ini;
    pthread_mutex_lock(&lock);
    ini_read(path ? path : "", &ini);
    pthread_mutex_unlock(&lock);
    free(path);
    int n = 0;
    char name[1024];
    if (!sec) {                      /* all section names */
        for (int i = 0; i < ini.n; i++)
            if (is_section(ini.line[i], name, sizeof name)) list_add(out, size, &n, name);
        ini_free(&ini);
        return n;
    }
    int s = find_section(&ini, sec);
    if (!key) {                      /* all keys of the section */
        if (s >= 0)
            for (int i = s + 1; i < ini.n && !is_section(ini.line[i], name, sizeof name); i++)
                if (is_key(ini.line[i], name, sizeof name, NULL)) list_add(out, size, &n, name);
        ini_free(&ini);
        return n;
    }
    int k = s >= 0 ? find_key(&ini, s, key, NULL) : -1;
    char *v;
    if (k >= 0) {
        const char *raw;
        is_key(ini.line[k], name, sizeof name, &raw);
        v = strdup(raw);
        char *t = trim(v);
        size_t l = strlen(t);
        if (l >= 2 && (t[0] == '"' || t[0] == '\'') && t[l - 1] == t[0]) { t[l - 1] = 0; t++; }
        memmove(v, t, strlen(t) + 1);
    } else {
        set_error(ERROR_FILE_NOT_FOUND);
        v = strdup(def ? def : "");
        char *e = v + strlen(v);
        while (e > v && e[-1] == ' ') *--e = 0;   /* Windows drops the default's trailing blanks */
    }
    ini_free(&ini);
    n = u2a(v, out, size);
    free(v);
    return n;
}

static int profile_int(const char *sec, const char *key, int def, const char *file)
{
    char buf[256];
    char tag[] = "\001\002";
    profile_get(sec, key, tag, buf, sizeof buf, file);
    if (strcmp(buf, tag) == 0) return def;
    char *p = buf;
    int neg = 0;
    if (*p == '-') { neg = 1; p++; }
    long v = 0;
    if (p[0] == '0' && (p[1] == 'x' || p[1] == 'X')) v = strtol(p + 2, NULL, 16);
    else while (isdigit((unsigned char)*p)) v = v * 10 + (*p++ - '0');
    return (int)(neg ? -v : v);
}

/* WritePrivateProfileString on UTF-8: a NULL key deletes the section, a NULL value the key. */
static int profile_write(const char *sec, const char *key, const char *val, const char *file)
{
    if (!sec || !file) { set_error(ERROR_INVALID_PARAMETER); return 0; }
    char *path = ini_path(file);
    Ini ini;
    pthread_mutex_lock(&lock);
    ini_read(path, &ini);
    int s = find_section(&ini, sec), end = ini.n, changed = 0;
    if (!key) {
        if (s >= 0) {
            find_key(&ini, s, "\001", &end);
            for (int i = s; i < end; i++) free(ini.line[i]);
            memmove(ini.line + s, ini.line + end, sizeof(char *) * (ini.n - end));
            ini.n -= end - s;
            changed = 1;
        }
    } else {
        int k = s >= 0 ? find_key(&ini, s, key, &end) : -1;
        if (!val) {
            if (k >= 0) {
                free(ini.line[k]);
                memmove(ini.line + k, ini.line + k + 1, sizeof(char *) * (ini.n - k - 1));
                ini.n--;
                changed = 1;
            }
        } else {
            char *l = malloc(strlen(key) + strlen(val) + 2);
            sprintf(l, "%s=%s", key, val);
            if (k >= 0) { free(ini.line[k]); ini.line[k] = l; }
            else {
                if (s < 0) {
                    char *h = malloc(strlen(sec) + 3);
                    sprintf(h, "[%s]", sec);
                    ini.line = realloc(ini.line, sizeof(char *) * (ini.n + 1));
                    ini.line[ini.n++] = h;
                    s = end = ini.n;
                } else {
                    /* after the section's last non-blank line */
                    while (end > s + 1 && !*trim(ini.line[end - 1])) end--;
                }
                ini.line = realloc(ini.line, sizeof(char *) * (ini.n + 1));
                memmove(ini.line + end + 1, ini.line + end, sizeof(char *) * (ini.n - end));
                ini.line[end] = l;
                ini.n++;
            }
            changed = 1;
        }
    }
    int ok = 1;
    if (changed) ok = ini_write(path, &ini);
    pthread_mutex_unlock(&lock);
    if (!ok) set_error(errno == ENOENT ? ERROR_PATH_NOT_FOUND : 5);
    ini_free(&ini);
    free(path);
    return ok;
}

EXPORT int GetPrivateProfileStringA(const char *sec, const char *key, const char *def, char *out, int size, const char *file)
{ return profile_get(sec, key, def, out, size, file); }
EXPORT int GetPrivateProfileString(const char *sec, const char *key, const char *def, char *out, int size, const char *file)
{ return profile_get(sec, key, def, out, size, file); }
EXPORT int GetPrivateProfileIntA(const char *sec, const char *key, int def, const char *file)
{ return profile_int(sec, key, def, file); }
EXPORT int GetPrivateProfileInt(const char *sec, const char *key, int def, const char *file)
{ return profile_int(sec, key, def, file); }
EXPORT int WritePrivateProfileStringA(const char *sec, const char *key, const char *val, const char *file)
{ return profile_write(sec, key, val, file); }
EXPORT int WritePrivateProfileString(const char *sec, const char *key, const char *val, const char *file)
{ return profile_write(sec, key, val, file); }

EXPORT int GetPrivateProfileStringW(const WCHAR16 *sec, const WCHAR16 *key, const WCHAR16 *def, WCHAR16 *out, int size, const WCHAR16 *file)
{
    char *s = w2u(sec), *k = w2u(key), *d = w2u(def), *f = w2u(file);
    int cap = size > 0 ? size * 4 + 4 : 4;
    char *buf = calloc(cap, 1);
    profile_get(s, k, d, buf, cap, f);
    int r = 0;
    if (out && size > 0) {
        if (!s || !k) {              /* NUL-separated list */
            int o = 0;
            for (char *p = buf; *p && o < size - 2; p += strlen(p) + 1) {
                o += u2w(p, out + o, size - 1 - o) + 1;
            }
            out[o < size ? o : size - 1] = 0;
            r = o;
        } else r = u2w(buf, out, size);
    }
    free(s); free(k); free(d); free(f); free(buf);
    return r;
}
EXPORT int GetPrivateProfileIntW(const WCHAR16 *sec, const WCHAR16 *key, int def, const WCHAR16 *file)
{
    char *s = w2u(sec), *k = w2u(key), *f = w2u(file);
    int r = profile_int(s, k, def, f);
    free(s); free(k); free(f);
    return r;
}
EXPORT int WritePrivateProfileStringW(const WCHAR16 *sec, const WCHAR16 *key, const WCHAR16 *val, const WCHAR16 *file)
{
    char *s = w2u(sec), *k = w2u(key), *v = w2u(val), *f = w2u(file);
    int r = profile_write(s, k, v, f);
    free(s); free(k); free(v); free(f);
    return r;
}

/* ------------------------------------------------------------------ LoadLibrary */

typedef struct Lib { void *h; int dl; int refs; char *path; struct Lib *next; } Lib;
static Lib *libs;

/* The folder of the managed program (the .exe on mono's command line), where Windows looks first. */
static int app_dir(char *out, size_t cap)
{
    FILE *f = fopen("/proc/self/cmdline", "rb");
    if (!f) return 0;
    char buf[8192];
    size_t n = fread(buf, 1, sizeof buf - 1, f);
    fclose(f);
    buf[n] = 0;
    for (size_t i = 0; i < n; i += strlen(buf + i) + 1) {
        size_t l = strlen(buf + i);
        if (l > 4 && (strcasecmp(buf + i + l - 4, ".exe") == 0 || strcasecmp(buf + i + l - 4, ".dll") == 0)) {
            char *r = realpath(buf + i, NULL);
            if (!r) continue;
            char *sl = strrchr(r, '/');
            if (sl) *sl = 0;
            snprintf(out, cap, "%s", r);
            free(r);
            return 1;
        }
    }
    return 0;
}

static int is_elf(const char *path)
{
    unsigned char m[4] = {0};
    FILE *f = fopen(path, "rb");
    if (!f) return 0;
    size_t n = fread(m, 1, 4, f);
    fclose(f);
    return n == 4 && m[0] == 0x7f && m[1] == 'E' && m[2] == 'L' && m[3] == 'F';
}

/* A handle when the named file exists (dlopen when it is an ELF library), else 0 with error 126. */
static void *load_library(const char *name)
{
    if (!name || !*name) { set_error(ERROR_MOD_NOT_FOUND); return NULL; }
    char *n = strdup(name);
    const char *base = strrchr(n, '\\') ? strrchr(n, '\\') + 1 : n;
    if (strrchr(base, '/')) base = strrchr(base, '/') + 1;
    if (!strchr(base, '.')) {                  /* Windows adds ".dll" to a name without one */
        n = realloc(n, strlen(n) + 5);
        strcat(n, ".dll");
    } else if (n[strlen(n) - 1] == '.') n[strlen(n) - 1] = 0;
    char *path = NULL;
    struct stat st;
    int bare = !strchr(n, '/') && !strchr(n, '\\');
    char dir[PATH_MAX];
    if (bare && app_dir(dir, sizeof dir)) {
        char *c = malloc(strlen(dir) + strlen(n) + 2);
        sprintf(c, "%s/%s", dir, n);
        path = winpath(c);
        free(c);
        if (stat(path, &st) != 0 || !S_ISREG(st.st_mode)) { free(path); path = NULL; }
    }
    Dl_info self;                              /* then the folder of this stand-in, beside the program */
    if (bare && !path && dladdr((void *)load_library, &self) && self.dli_fname && strrchr(self.dli_fname, '/')) {
        size_t dl = (size_t)(strrchr(self.dli_fname, '/') - self.dli_fname);
        char *c = malloc(dl + strlen(n) + 2);
        sprintf(c, "%.*s/%s", (int)dl, self.dli_fname, n);
        path = winpath(c);
        free(c);
        if (stat(path, &st) != 0 || !S_ISREG(st.st_mode)) { free(path); path = NULL; }
    }
    if (!path) {
        path = winpath(n);
        if (stat(path, &st) != 0 || !S_ISREG(st.st_mode)) { free(path); path = NULL; }
    }
    if (bare && !path) {                       /* then the Windows folder */
        char *c = malloc(strlen(windir()) + strlen(n) + 2);
        sprintf(c, "%s/%s", windir(), n);
        path = winpath(c);
        free(c);
        if (stat(path, &st) != 0 || !S_ISREG(st.st_mode)) { free(path); path = NULL; }
    }
    free(n);
    if (!path) { set_error(ERROR_MOD_NOT_FOUND); return NULL; }
    char *real = realpath(path, NULL);
    if (real) { free(path); path = real; }
    pthread_mutex_lock(&lock);
    for (Lib *l = libs; l; l = l->next)
        if (strcmp(l->path, path) == 0) {
            l->refs++;
            pthread_mutex_unlock(&lock);
            free(path);
            return l->h;
        }
    Lib *l = calloc(1, sizeof *l);
    l->path = path;
    l->refs = 1;
    if (is_elf(path) && (l->h = dlopen(path, RTLD_LAZY | RTLD_LOCAL))) l->dl = 1;
    else l->h = l;                              /* a file that is no library here still has a handle */
    l->next = libs;
    libs = l;
    pthread_mutex_unlock(&lock);
    return l->h;
}

EXPORT void *LoadLibraryA(const char *name) { return load_library(name); }
EXPORT void *LoadLibrary(const char *name) { return load_library(name); }
EXPORT void *LoadLibraryW(const WCHAR16 *name)
{
    char *n = w2u(name);
    void *h = load_library(n);
    free(n);
    return h;
}

EXPORT int FreeLibrary(void *h)
{
    pthread_mutex_lock(&lock);
    for (Lib **pl = &libs; *pl; pl = &(*pl)->next) {
        Lib *l = *pl;
        if (l->h != h) continue;
        if (--l->refs == 0) {
            if (l->dl) dlclose(l->h);
            *pl = l->next;
            free(l->path);
            free(l);
        }
        pthread_mutex_unlock(&lock);
        return 1;
    }
    pthread_mutex_unlock(&lock);
    set_error(ERROR_INVALID_HANDLE);
    return 0;
}

/* ------------------------------------------------------------------ global atoms */

#define MAXATOM 0x3FFF
static char *atoms[MAXATOM];
static int atom_refs[MAXATOM];

static uint16_t add_atom(const char *s)
{
    if (!s || !*s || strlen(s) > 255) { set_error(ERROR_INVALID_PARAMETER); return 0; }
    if (s[0] == '#' && isdigit((unsigned char)s[1])) {  /* "#123" is the integer atom 123 */
        long v = strtol(s + 1, NULL, 10);
        if (v > 0 && v < 0xC000) return (uint16_t)v;
        set_error(ERROR_INVALID_PARAMETER);
        return 0;
    }
    pthread_mutex_lock(&lock);
    int freei = -1;
    for (int i = 0; i < MAXATOM; i++) {
        if (atoms[i] && ci_cmp(atoms[i], s) == 0) { atom_refs[i]++; pthread_mutex_unlock(&lock); return 0xC000 + i; }
        if (!atoms[i] && freei < 0) freei = i;
    }
    if (freei < 0) { pthread_mutex_unlock(&lock); set_error(8); return 0; }
    atoms[freei] = strdup(s);
    atom_refs[freei] = 1;
    pthread_mutex_unlock(&lock);
    return 0xC000 + freei;
}

/* The atom's name as UTF-8 (caller frees), or NULL. */
static char *atom_name(uint16_t a)
{
    char *r = NULL;
    if (a > 0 && a < 0xC000) {
        r = malloc(8);
        sprintf(r, "#%u", a);
        return r;
    }
    pthread_mutex_lock(&lock);
    if (a >= 0xC000 && atoms[a - 0xC000]) r = strdup(atoms[a - 0xC000]);
    pthread_mutex_unlock(&lock);
    if (!r) set_error(ERROR_INVALID_HANDLE);
    return r;
}

EXPORT uint16_t GlobalAddAtomA(const char *s) { return add_atom(s); }
EXPORT uint16_t GlobalAddAtom(const char *s) { return add_atom(s); }
EXPORT uint16_t GlobalAddAtomW(const WCHAR16 *w)
{
    char *s = w2u(w);
    uint16_t a = add_atom(s);
    free(s);
    return a;
}

/* 0 when deleted (or an integer atom), else the atom back, as Windows answers. */
EXPORT uint16_t GlobalDeleteAtom(uint16_t a)
{
    if (a > 0 && a < 0xC000) return 0;
    pthread_mutex_lock(&lock);
    int i = a - 0xC000;
    if (a >= 0xC000 && atoms[i]) {
        if (--atom_refs[i] == 0) { free(atoms[i]); atoms[i] = NULL; }
        pthread_mutex_unlock(&lock);
        return 0;
    }
    pthread_mutex_unlock(&lock);
    set_error(ERROR_INVALID_HANDLE);
    return a;
}

EXPORT int GlobalGetAtomNameA(uint16_t a, char *buf, int size)
{
    char *s = atom_name(a);
    if (!s) return 0;
    int n = u2a(s, buf, size);
    free(s);
    return n;
}
EXPORT int GlobalGetAtomNameW(uint16_t a, WCHAR16 *buf, int size)
{
    char *s = atom_name(a);
    if (!s) return 0;
    int n = u2w(s, buf, size);
    free(s);
    return n;
}
/* The only declaring part (a VB Declare Unicode) hands a StringBuilder, which Mono passes as a
   UTF-16 buffer under the plain name. */
EXPORT int GlobalGetAtomName(uint16_t a, WCHAR16 *buf, int size) { return GlobalGetAtomNameW(a, buf, size); }

/* ------------------------------------------------------------------ drives and volumes */

#define DRIVE_UNKNOWN 0
#define DRIVE_NO_ROOT_DIR 1
#define DRIVE_REMOVABLE 2
#define DRIVE_FIXED 3
#define DRIVE_REMOTE 4
#define DRIVE_CDROM 5
#define DRIVE_RAMDISK 6

/* The mounted file system holding path (the longest mount point that is its prefix). */
static int find_mount(const char *path, char *dir, size_t dcap, char *type, size_t tcap, char *dev, size_t devcap)
{
    FILE *m = setmntent("/proc/self/mounts", "r");
    if (!m) return 0;
    struct mntent *e;
    size_t best = 0;
    int found = 0;
    while ((e = getmntent(m))) {
        size_t l = strlen(e->mnt_dir);
        int match = strcmp(e->mnt_dir, "/") == 0 ||
                    (strncmp(path, e->mnt_dir, l) == 0 && (path[l] == 0 || path[l] == '/'));
        if (match && (l >= best || !found)) {
            best = l;
            found = 1;
            snprintf(dir, dcap, "%s", e->mnt_dir);
            snprintf(type, tcap, "%s", e->mnt_type);
            snprintf(dev, devcap, "%s", e->mnt_fsname);
        }
    }
    endmntent(m);
    return found;
}

static char *root_path(const char *root)
{
    if (!root) {
        char cwd[PATH_MAX];
        return strdup(getcwd(cwd, sizeof cwd) ? cwd : "/");
    }
    char *p = winpath(root);
    if (!*p) { free(p); p = strdup("/"); }
    size_t l = strlen(p);
    if (l > 1 && p[l - 1] == '/') p[l - 1] = 0;
    return p;
}

static int drive_type(const char *root)
{
    char *p = root_path(root);
    struct stat st;
    if (stat(p, &st) != 0 || !S_ISDIR(st.st_mode)) { free(p); return DRIVE_NO_ROOT_DIR; }
    char dir[PATH_MAX], type[64], dev[PATH_MAX];
    char *real = realpath(p, NULL);
    int ok = find_mount(real ? real : p, dir, sizeof dir, type, sizeof type, dev, sizeof dev);
    free(real);
    free(p);
    if (!ok) return DRIVE_UNKNOWN;
    static const char *remote[] = {"nfs", "nfs4", "cifs", "smb3", "smbfs", "sshfs", "fuse.sshfs", "9p", "afs", "ncpfs", NULL};
    for (int i = 0; remote[i]; i++) if (strcmp(type, remote[i]) == 0) return DRIVE_REMOTE;
    if (strcmp(type, "iso9660") == 0 || strcmp(type, "udf") == 0) return DRIVE_CDROM;
    if (strcmp(type, "tmpfs") == 0 || strcmp(type, "ramfs") == 0) return DRIVE_RAMDISK;
    if (strncmp(dev, "/dev/", 5) == 0) {       /* a block device that says it is removable */
        char sys[PATH_MAX + 32], name[PATH_MAX];
        snprintf(name, sizeof name, "%s", dev + 5);
        for (int l = (int)strlen(name); l > 0 && isdigit((unsigned char)name[l - 1]); l--) name[l - 1] = 0;
        snprintf(sys, sizeof sys, "/sys/block/%s/removable", name);
        FILE *f = fopen(sys, "r");
        if (f) {
            int c = fgetc(f);
            fclose(f);
            if (c == '1') return DRIVE_REMOVABLE;
        }
    }
    return DRIVE_FIXED;
}

EXPORT int GetDriveTypeA(const char *root) { return drive_type(root); }
EXPORT int GetDriveType(const char *root) { return drive_type(root); }
EXPORT int GetDriveTypeW(const WCHAR16 *root)
{
    char *r = w2u(root);
    int t = drive_type(r);
    free(r);
    return t;
}

/* Label (from /dev/disk/by-label), serial (the file system id), name length, flags, type. */
static int volume_info(const char *root, char *label, size_t lcap, uint32_t *serial, uint32_t *maxlen,
                       uint32_t *flags, char *fsname, size_t fcap)
{
    char *p = root_path(root);
    struct statvfs sv;
    char dir[PATH_MAX], type[64], dev[PATH_MAX];
    char *real = realpath(p, NULL);
    if (!real || statvfs(real, &sv) != 0 || !find_mount(real, dir, sizeof dir, type, sizeof type, dev, sizeof dev)) {
        free(real);
        free(p);
        set_error(ERROR_PATH_NOT_FOUND);
        return 0;
    }
    label[0] = 0;
    char *devreal = realpath(dev, NULL);
    DIR *d = devreal ? opendir("/dev/disk/by-label") : NULL;
    struct dirent *de;
    while (d && (de = readdir(d))) {
        char link[PATH_MAX];
        snprintf(link, sizeof link, "/dev/disk/by-label/%s", de->d_name);
        char *t = realpath(link, NULL);
        if (t && strcmp(t, devreal) == 0) snprintf(label, lcap, "%s", de->d_name);
        free(t);
    }
    if (d) closedir(d);
    free(devreal);
    *serial = (uint32_t)sv.f_fsid;
    *maxlen = (uint32_t)sv.f_namemax;
    /* case-sensitive search, case-preserved names, Unicode names; read-only volume */
    *flags = 0x1 | 0x2 | 0x4 | ((sv.f_flag & ST_RDONLY) ? 0x80000 : 0);
    snprintf(fsname, fcap, "%s", type);
    free(real);
    free(p);
    return 1;
}

EXPORT int GetVolumeInformationA(const char *root, char *vol, int vsize, uint32_t *serial, uint32_t *maxlen,
                                 uint32_t *flags, char *fs, int fsize)
{
    char label[256], type[64];
    uint32_t s, m, f;
    if (!volume_info(root, label, sizeof label, &s, &m, &f, type, sizeof type)) return 0;
    if (vol && vsize > 0) u2a(label, vol, vsize);
    if (fs && fsize > 0) u2a(type, fs, fsize);
    if (serial) *serial = s;
    if (maxlen) *maxlen = m;
    if (flags) *flags = f;
    return 1;
}
EXPORT int GetVolumeInformation(const char *root, char *vol, int vsize, uint32_t *serial, uint32_t *maxlen,
                                uint32_t *flags, char *fs, int fsize)
{ return GetVolumeInformationA(root, vol, vsize, serial, maxlen, flags, fs, fsize); }
EXPORT int GetVolumeInformationW(const WCHAR16 *root, WCHAR16 *vol, int vsize, uint32_t *serial, uint32_t *maxlen,
                                 uint32_t *flags, WCHAR16 *fs, int fsize)
{
    char *r = w2u(root);
    char label[256], type[64];
    uint32_t s, m, f;
    int ok = volume_info(r, label, sizeof label, &s, &m, &f, type, sizeof type);
    free(r);
    if (!ok) return 0;
    if (vol && vsize > 0) u2w(label, vol, vsize);
    if (fs && fsize > 0) u2w(type, fs, fsize);
    if (serial) *serial = s;
    if (maxlen) *maxlen = m;
    if (flags) *flags = f;
    return 1;
}
