/* Stand-in for wininet.dll (Windows): the FTP calls (InternetOpen/Connect, FtpSet/GetCurrentDirectory, FtpFindFirstFile/InternetFindNextFile, FtpGetFile/PutFile/CreateDirectory/RemoveDirectory/DeleteFile/RenameFile, InternetCloseHandle, InternetGetLastResponseInfo), done as real FTP (passive mode) over a socket. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <errno.h>
#include <fnmatch.h>
#include <netdb.h>
#include <pthread.h>
#include <unistd.h>
#include <sys/socket.h>
#include <sys/types.h>
#include "win32_common.h"

#define EXPORT __attribute__((visibility("default")))
#define ERROR_INSUFFICIENT_BUFFER 122
#define ERROR_NO_MORE_FILES 18
#define ERROR_FILE_EXISTS 80
#define ERROR_INVALID_HANDLE 6
#define ERROR_INTERNET_NAME_NOT_RESOLVED 12007
#define ERROR_INTERNET_CANNOT_CONNECT 12029
#define ERROR_INTERNET_EXTENDED_ERROR 12003
#define ERROR_INTERNET_LOGIN_FAILURE 12015
#define ERROR_FTP_TRANSFER_IN_PROGRESS 12110
#define FILE_ATTRIBUTE_DIRECTORY 16
#define FILE_ATTRIBUTE_NORMAL 128
#define MAXH 256

/* WIN32_FIND_DATAA as the caller lays it out (318 bytes). */
#pragma pack(push, 4)
typedef struct {
    uint32_t attr;
    uint32_t created[2], accessed[2], written[2];
    uint32_t size_high, size_low, res0, res1;
    char name[260];
    char alt[14];
} FINDDATA;
#pragma pack(pop)

typedef struct { char name[260]; int dir; uint64_t size; } Entry;
enum { H_FREE, H_SESSION, H_CONNECT, H_FIND };
typedef struct {
    int kind, sock, parent, busy;         /* busy: a find handle of this connection is open */
    Entry *ents; int nents, cur;
} Handle;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Handle H[MAXH];
static int next_h = 1;                    /* handles are never reused */
static __thread char last_resp[2048];
static __thread int last_code;

static void set_error(int e) { errno = e; }

static int new_handle(int kind, int sock, int parent)
{
    pthread_mutex_lock(&lock);
    int h = 0;
    for (int i = 0; i < MAXH - 1 && !h; i++) {
        int k = next_h; next_h = next_h % (MAXH - 1) + 1;
        if (H[k].kind == H_FREE) h = k;
    }
    if (h) { memset(&H[h], 0, sizeof H[h]); H[h].kind = kind; H[h].sock = sock; H[h].parent = parent; }
    pthread_mutex_unlock(&lock);
    return h;
}

static Handle *get(intptr_t v, int kind)
{
    int h = (int)(uint32_t)v;
    if (h <= 0 || h >= MAXH || H[h].kind != kind) { set_error(ERROR_INVALID_HANDLE); return NULL; }
    return &H[h];
}

/* ---------- the control connection ---------- */
static int read_line(int s, char *buf, size_t n)
{
    size_t i = 0; char c;
    while (i + 1 < n) {
        ssize_t r = recv(s, &c, 1, 0);
        if (r <= 0) return -1;
        if (c == '\n') break;
        if (c != '\r') buf[i++] = c;
    }
    buf[i] = 0;
    return (int)i;
}

/* Reads a (possibly multi-line) reply; keeps its text for InternetGetLastResponseInfo. */
static int reply(int s)
{
    char line[1024];
    last_resp[0] = 0;
    if (read_line(s, line, sizeof line) < 0) { last_code = 0; return 0; }
    int code = atoi(line);
    snprintf(last_resp, sizeof last_resp, "%s\r\n", line);
    if (strlen(line) > 3 && line[3] == '-') {
        char end[5]; snprintf(end, sizeof end, "%.3s ", line);
        while (read_line(s, line, sizeof line) >= 0) {
            size_t l = strlen(last_resp);
            snprintf(last_resp + l, sizeof last_resp - l, "%s\r\n", line);
            if (!strncmp(line, end, 4)) break;
        }
    }
    last_code = code;
    return code;
}

static int cmd(int s, const char *fmt, const char *arg)
{
    char b[1200];
    snprintf(b, sizeof b, fmt, arg ? arg : "");
    strcat(b, "\r\n");
    if (send(s, b, strlen(b), MSG_NOSIGNAL) < 0) return 0;
    return reply(s);
}

static int tcp_connect(const char *host, int port)
{
    struct addrinfo hints = {0}, *res, *a;
    char ps[16];
    hints.ai_socktype = SOCK_STREAM;
    snprintf(ps, sizeof ps, "%d", port);
    if (getaddrinfo(host, ps, &hints, &res) != 0) { set_error(ERROR_INTERNET_NAME_NOT_RESOLVED); return -1; }
    int s = -1;
    for (a = res; a; a = a->ai_next) {
        s = socket(a->ai_family, a->ai_socktype, a->ai_protocol);
        if (s < 0) continue;
        if (connect(s, a->ai_addr, a->ai_addrlen) == 0) break;
        close(s); s = -1;
    }
    freeaddrinfo(res);
    if (s < 0) set_error(ERROR_INTERNET_CANNOT_CONNECT);
    return s;
}

/* Opens the data connection of a passive transfer. */
static int pasv(int s)
{
    if (cmd(s, "PASV", NULL) != 227) { set_error(ERROR_INTERNET_EXTENDED_ERROR); return -1; }
    char *p = strchr(last_resp, '(');
    int h1, h2, h3, h4, p1, p2;
    if (!p || sscanf(p + 1, "%d,%d,%d,%d,%d,%d", &h1, &h2, &h3, &h4, &p1, &p2) != 6) { set_error(ERROR_INTERNET_EXTENDED_ERROR); return -1; }
    char host[64];
    snprintf(host, sizeof host, "%d.%d.%d.%d", h1, h2, h3, h4);
    return tcp_connect(host, p1 * 256 + p2);
}

/* A command answered by one reply: ok when the reply code is in [lo, hi]. */
static int simple(intptr_t hc, const char *fmt, const char *arg, int lo, int hi)
{
    Handle *c = get(hc, H_CONNECT);
    if (!c) return 0;
    int code = cmd(c->sock, fmt, arg);
    if (code < lo || code > hi) { set_error(ERROR_INTERNET_EXTENDED_ERROR); return 0; }
    return 1;
}

/* ---------- sessions and connections ---------- */
EXPORT intptr_t InternetOpenA(const char *agent, int access, const char *proxy, const char *bypass, int flags)
{
    return new_handle(H_SESSION, -1, 0);
}

EXPORT intptr_t InternetConnectA(intptr_t hs, const char *server, int port, const char *user, const char *pass,
                                 int service, int flags, intptr_t context)
{
    if (!get(hs, H_SESSION)) return 0;
    if ((int)service != 1 || !server || !*server) { set_error(ERROR_INVALID_HANDLE); return 0; }   /* FTP only */
    int s = tcp_connect(server, (port & 0xFFFF) ? (port & 0xFFFF) : 21);
    if (s < 0) return 0;
    int code = reply(s);
    if (code != 220) { close(s); set_error(ERROR_INTERNET_CANNOT_CONNECT); return 0; }
    const char *u = (user && *user) ? user : "anonymous";
    const char *p = (user && *user) ? (pass ? pass : "") : "anonymous@";
    code = cmd(s, "USER %s", u);
    if (code == 331) code = cmd(s, "PASS %s", p);
    if (code != 230) { close(s); set_error(ERROR_INTERNET_LOGIN_FAILURE); return 0; }
    if (cmd(s, "TYPE I", NULL) != 200) { close(s); set_error(ERROR_INTERNET_EXTENDED_ERROR); return 0; }
    int h = new_handle(H_CONNECT, s, (int)(uint32_t)hs);
    if (!h) close(s);
    return h;
}

EXPORT int InternetCloseHandle(intptr_t hv)
{
    int h = (int)(uint32_t)hv;
    if (h <= 0 || h >= MAXH || H[h].kind == H_FREE) { set_error(ERROR_INVALID_HANDLE); return 0; }
    Handle *x = &H[h];
    if (x->kind == H_CONNECT) {
        cmd(x->sock, "QUIT", NULL);
        close(x->sock);
        for (int i = 1; i < MAXH; i++) if (H[i].kind == H_FIND && H[i].parent == h) { free(H[i].ents); H[i].kind = H_FREE; }
    } else if (x->kind == H_FIND) {
        if (x->parent > 0 && x->parent < MAXH && H[x->parent].kind == H_CONNECT) H[x->parent].busy = 0;
        free(x->ents);
    } else if (x->kind == H_SESSION) {
        for (int i = 1; i < MAXH; i++) if (H[i].kind == H_CONNECT && H[i].parent == h) InternetCloseHandle(i);
    }
    pthread_mutex_lock(&lock);
    x->kind = H_FREE;
    pthread_mutex_unlock(&lock);
    return 1;
}

EXPORT int InternetGetLastResponseInfoA(uint32_t *err, char *buf, uint32_t *len)
{
    if (err) *err = (uint32_t)last_code;
    size_t need = strlen(last_resp);
    if (!len) return 0;
    if (!buf || *len <= need) { *len = (uint32_t)need + 1; set_error(ERROR_INSUFFICIENT_BUFFER); return 0; }
    memcpy(buf, last_resp, need + 1);
    *len = (uint32_t)need;
    return 1;
}

/* ---------- directories ---------- */
EXPORT int FtpSetCurrentDirectoryA(intptr_t hc, const char *dir) { return simple(hc, "CWD %s", dir, 200, 299); }
EXPORT int FtpCreateDirectoryA(intptr_t hc, const char *dir) { return simple(hc, "MKD %s", dir, 200, 299); }
EXPORT int FtpRemoveDirectoryA(intptr_t hc, const char *dir) { return simple(hc, "RMD %s", dir, 200, 299); }
EXPORT int FtpDeleteFileA(intptr_t hc, const char *name) { return simple(hc, "DELE %s", name, 200, 299); }
EXPORT int FtpRenameFileA(intptr_t hc, const char *from, const char *to)
{
    return simple(hc, "RNFR %s", from, 300, 399) && simple(hc, "RNTO %s", to, 200, 299);
}

EXPORT int FtpGetCurrentDirectoryA(intptr_t hc, char *buf, uint32_t *len)
{
    Handle *c = get(hc, H_CONNECT);
    if (!c || !len) return 0;
    if (cmd(c->sock, "PWD", NULL) != 257) { set_error(ERROR_INTERNET_EXTENDED_ERROR); return 0; }
    char *a = strchr(last_resp, '"'), *b = a ? strchr(a + 1, '"') : NULL;
    if (!b) { set_error(ERROR_INTERNET_EXTENDED_ERROR); return 0; }
    size_t n = (size_t)(b - a - 1);
    if (!buf || *len <= n) { *len = (uint32_t)n + 1; set_error(ERROR_INSUFFICIENT_BUFFER); return 0; }
    memcpy(buf, a + 1, n); buf[n] = 0;
    *len = (uint32_t)n;
    return 1;
}

/* ---------- listings ---------- */
/* One line of a Unix-style LIST: "drwxr-xr-x 2 owner group 4096 Dec 15 20:00 name". */
static int parse_list_line(const char *line, Entry *e)
{
    const char *p = line;
    if (!*p || (*p != '-' && *p != 'd' && *p != 'l')) return 0;
    e->dir = *p == 'd';
    char sz[32] = "";
    for (int f = 0; f < 8; f++) {
        while (*p == ' ') p++;
        const char *st = p;
        while (*p && *p != ' ') p++;
        if (f == 4) snprintf(sz, sizeof sz, "%.*s", (int)(p - st), st);
        if (!*p) return 0;
    }
    while (*p == ' ') p++;
    snprintf(e->name, sizeof e->name, "%s", p);
    if (*line == 'l') { char *arrow = strstr(e->name, " -> "); if (arrow) *arrow = 0; }
    e->size = strtoull(sz, NULL, 10);
    return e->name[0] && strcmp(e->name, ".") && strcmp(e->name, "..");
}

static void fill(FINDDATA *fd, const Entry *e)
{
    memset(fd, 0, sizeof *fd);
    fd->attr = e->dir ? FILE_ATTRIBUTE_DIRECTORY : FILE_ATTRIBUTE_NORMAL;
    fd->size_high = (uint32_t)(e->size >> 32);
    fd->size_low = (uint32_t)e->size;
    snprintf(fd->name, sizeof fd->name, "%s", e->name);
}

EXPORT intptr_t FtpFindFirstFileA(intptr_t hc, const char *search, FINDDATA *fd, int flags, intptr_t context)
{
    Handle *c = get(hc, H_CONNECT);
    if (!c) return 0;
    if (c->busy) { set_error(ERROR_FTP_TRANSFER_IN_PROGRESS); return 0; }
    const char *mask = (search && *search) ? search : "*.*";
    int d = pasv(c->sock);
    if (d < 0) return 0;
    int code = cmd(c->sock, "LIST", NULL);
    if (code != 125 && code != 150) { close(d); set_error(ERROR_INTERNET_EXTENDED_ERROR); return 0; }
    Entry *ents = NULL; int n = 0, cap = 0;
    char line[1024];
    while (read_line(d, line, sizeof line) >= 0) {
        Entry e;
        if (!parse_list_line(line, &e)) continue;
        /* "*.*" matches every name, as on Windows */
        if (strcmp(mask, "*.*") && strcmp(mask, "*") && fnmatch(mask, e.name, FNM_CASEFOLD) != 0) continue;
        if (n == cap) { cap = cap ? cap * 2 : 16; ents = realloc(ents, cap * sizeof *ents); }
        ents[n++] = e;
    }
    close(d);
    reply(c->sock);                       /* 226 transfer complete */
    if (n == 0) { free(ents); set_error(ERROR_NO_MORE_FILES); return 0; }
    int h = new_handle(H_FIND, -1, (int)(uint32_t)hc);
    if (!h) { free(ents); return 0; }
    H[h].ents = ents; H[h].nents = n; H[h].cur = 0;
    c->busy = 1;
    if (fd) fill(fd, &ents[0]);
    return h;
}

EXPORT int InternetFindNextFileA(intptr_t hf, FINDDATA *fd)
{
    Handle *f = get(hf, H_FIND);
    if (!f) return 0;
    if (f->cur + 1 >= f->nents) { set_error(ERROR_NO_MORE_FILES); return 0; }
    f->cur++;
    if (fd) fill(fd, &f->ents[f->cur]);
    return 1;
}

/* ---------- transfers ---------- */
EXPORT int FtpGetFileA(intptr_t hc, const char *remote, const char *local, int fail_if_exists, int attrs, int flags, intptr_t context)
{
    Handle *c = get(hc, H_CONNECT);
    if (!c || !remote || !local) return 0;
    char *path = winpath(local);
    if (fail_if_exists && access(path, F_OK) == 0) { free(path); set_error(ERROR_FILE_EXISTS); return 0; }
    int d = pasv(c->sock);
    if (d < 0) { free(path); return 0; }
    int code = cmd(c->sock, "RETR %s", remote);
    if (code != 125 && code != 150) { close(d); free(path); set_error(ERROR_INTERNET_EXTENDED_ERROR); return 0; }
    FILE *out = fopen(path, "wb");
    free(path);
    char buf[65536]; ssize_t r;
    while ((r = recv(d, buf, sizeof buf, 0)) > 0) if (out) fwrite(buf, 1, (size_t)r, out);
    close(d);
    int ok = out && fclose(out) == 0;
    code = reply(c->sock);
    if (!ok || code < 200 || code > 299) { set_error(ERROR_INTERNET_EXTENDED_ERROR); return 0; }
    return 1;
}

EXPORT int FtpPutFileA(intptr_t hc, const char *local, const char *remote, int flags, intptr_t context)
{
    Handle *c = get(hc, H_CONNECT);
    if (!c || !remote || !local) return 0;
    char *path = winpath(local);
    FILE *in = fopen(path, "rb");
    free(path);
    if (!in) { set_error(ENOENT); return 0; }
    int d = pasv(c->sock);
    if (d < 0) { fclose(in); return 0; }
    int code = cmd(c->sock, "STOR %s", remote);
    if (code != 125 && code != 150) { close(d); fclose(in); set_error(ERROR_INTERNET_EXTENDED_ERROR); return 0; }
    char buf[65536]; size_t r; int ok = 1;
    while ((r = fread(buf, 1, sizeof buf, in)) > 0) if (send(d, buf, r, MSG_NOSIGNAL) < 0) { ok = 0; break; }
    fclose(in);
    close(d);
    code = reply(c->sock);
    if (!ok || code < 200 || code > 299) { set_error(ERROR_INTERNET_EXTENDED_ERROR); return 0; }
    return 1;
}
