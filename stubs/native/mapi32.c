/* Stand-in for mapi32.dll (Simple MAPI, the mail client a Windows program hands its mail to): MAPILogon,
   MAPILogoff and MAPISendMail. Each message sent is written, with its attachments, as one .eml file (MIME,
   attachments in base64) into the outbox folder.
   Setting: the environment variable MAPI_OUTBOX names the outbox folder; unset, it is $HOME/Outbox.
   The folder is made when missing. File names: <yyyymmdd-hhmmss>-<pid>-<n>.eml. Nothing is mailed. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <ctype.h>
#include <errno.h>
#include <time.h>
#include <unistd.h>
#include <pthread.h>
#include <sys/stat.h>

#define EXPORT __attribute__((visibility("default")))

#define SUCCESS_SUCCESS 0
#define MAPI_E_FAILURE 2
#define MAPI_E_INSUFFICIENT_MEMORY 5
#define MAPI_E_ATTACHMENT_NOT_FOUND 11
#define MAPI_E_ATTACHMENT_OPEN_FAILURE 12
#define MAPI_E_INVALID_SESSION 19
#define MAPI_E_INVALID_RECIPS 25
#define MAPI_DIALOG 0x8
#define MAPI_TO 1
#define MAPI_CC 2
#define MAPI_BCC 3

/* Simple MAPI structures (ULONG is 32 bits in the Windows ABI the callers marshal to) */
typedef struct { uint32_t ulReserved, ulRecipClass; char *lpszName, *lpszAddress; uint32_t ulEIDSize; void *lpEntryID; } MapiRecipDesc;
typedef struct { uint32_t ulReserved, flFlags, nPosition; char *lpszPathName, *lpszFileName; void *lpFileType; } MapiFileDesc;
typedef struct {
    uint32_t ulReserved; char *lpszSubject, *lpszNoteText, *lpszMessageType, *lpszDateReceived, *lpszConversationID;
    uint32_t flFlags; MapiRecipDesc *lpOriginator; uint32_t nRecipCount; MapiRecipDesc *lpRecips;
    uint32_t nFileCount; MapiFileDesc *lpFiles;
} MapiMessage;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static uintptr_t next_session = 0x4D41;
static int seq;

/* A Windows path as a Unix one: drive letter dropped, backslashes turned. */
static void to_unix(char *dst, const char *src, size_t n)
{
    if (!src) src = "";
    if (isalpha((unsigned char)src[0]) && src[1] == ':' && (src[2] == '\\' || src[2] == '/')) src += 2;
    size_t i = 0;
    for (; src[i] && i < n - 1; i++) dst[i] = src[i] == '\\' ? '/' : src[i];
    dst[i] = 0;
}

static int mkdirs(const char *path)
{
    char b[4096]; snprintf(b, sizeof b, "%s", path);
    for (char *p = b + 1; *p; p++) if (*p == '/') { *p = 0; mkdir(b, 0777); *p = '/'; }
    return mkdir(b, 0777) == 0 || errno == EEXIST;
}

static void outbox(char *out, size_t n)
{
    const char *e = getenv("MAPI_OUTBOX"), *home = getenv("HOME");
    if (e && *e) to_unix(out, e, n);
    else snprintf(out, n, "%s/Outbox", home ? home : ".");
}

EXPORT uint32_t MAPILogon(uintptr_t ulUIParam, const char *lpszProfileName, const char *lpszPassword, uint32_t flFlags,
                          uint32_t ulReserved, uintptr_t *lplhSession)
{
    if (!lplhSession) return MAPI_E_FAILURE;
    pthread_mutex_lock(&lock); *lplhSession = next_session++; pthread_mutex_unlock(&lock);
    return SUCCESS_SUCCESS;
}

EXPORT uint32_t MAPILogoff(uintptr_t lhSession, uintptr_t ulUIParam, uint32_t flFlags, uint32_t ulReserved)
{
    return lhSession ? SUCCESS_SUCCESS : MAPI_E_INVALID_SESSION;
}

static const char *addr_of(const MapiRecipDesc *r)
{
    const char *a = r->lpszAddress && *r->lpszAddress ? r->lpszAddress : r->lpszName;
    if (!a) return "";
    return strncasecmp(a, "SMTP:", 5) == 0 ? a + 5 : a;
}

static void write_addrs(FILE *f, const char *hdr, const MapiMessage *m, uint32_t cls)
{
    int any = 0;
    for (uint32_t i = 0; i < m->nRecipCount; i++) {
        const MapiRecipDesc *r = &m->lpRecips[i];
        if (r->ulRecipClass != cls) continue;
        const char *a = addr_of(r), *nm = r->lpszName;
        fprintf(f, "%s", any ? ",\r\n " : hdr);
        if (nm && *nm && strcmp(nm, a)) fprintf(f, "\"%s\" <%s>", nm, a); else fprintf(f, "<%s>", a);
        any = 1;
    }
    if (any) fprintf(f, "\r\n");
}

static void write_base64(FILE *f, FILE *in)
{
    static const char t[] = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789+/";
    unsigned char b[57]; size_t n;
    while ((n = fread(b, 1, sizeof b, in)) > 0) {
        for (size_t i = 0; i < n; i += 3) {
            uint32_t v = b[i] << 16 | (i + 1 < n ? b[i + 1] << 8 : 0) | (i + 2 < n ? b[i + 2] : 0);
            fputc(t[v >> 18 & 63], f); fputc(t[v >> 12 & 63], f);
            fputc(i + 1 < n ? t[v >> 6 & 63] : '=', f); fputc(i + 2 < n ? t[v & 63] : '=', f);
        }
        fprintf(f, "\r\n");
    }
}

/* Text lines end in CRLF in the message. */
static void write_text(FILE *f, const char *s)
{
    for (; s && *s; s++) {
        if (*s == '\r') continue;
        if (*s == '\n') fputs("\r\n", f); else fputc(*s, f);
    }
    fputs("\r\n", f);
}

EXPORT uint32_t MAPISendMail(uintptr_t lhSession, uintptr_t ulUIParam, const MapiMessage *lpMessage, uint32_t flFlags, uint32_t ulReserved)
{
    if (!lpMessage) return MAPI_E_FAILURE;
    const MapiMessage *m = lpMessage;
    /* With no compose window, the client needs someone to send to. */
    if (!(flFlags & MAPI_DIALOG) && (m->nRecipCount == 0 || !m->lpRecips)) return MAPI_E_INVALID_RECIPS;
    char path[4096];
    for (uint32_t i = 0; i < m->nFileCount; i++) {
        to_unix(path, m->lpFiles[i].lpszPathName, sizeof path);
        struct stat sb;
        if (stat(path, &sb) != 0 || !S_ISREG(sb.st_mode)) return MAPI_E_ATTACHMENT_NOT_FOUND;
    }

    char dir[4096], name[4200], tmp[4300], stamp[32], date[64];
    outbox(dir, sizeof dir);
    if (!mkdirs(dir)) return MAPI_E_FAILURE;
    time_t now = time(NULL); struct tm tmv; localtime_r(&now, &tmv);
    strftime(stamp, sizeof stamp, "%Y%m%d-%H%M%S", &tmv);
    strftime(date, sizeof date, "%a, %d %b %Y %H:%M:%S %z", &tmv);
    pthread_mutex_lock(&lock); int n = ++seq; pthread_mutex_unlock(&lock);
    snprintf(name, sizeof name, "%s/%s-%d-%d.eml", dir, stamp, (int)getpid(), n);
    snprintf(tmp, sizeof tmp, "%s.part", name);
    FILE *f = fopen(tmp, "wb");
    if (!f) return MAPI_E_FAILURE;

    char boundary[64]; snprintf(boundary, sizeof boundary, "=_mapi32_%s_%d_%d", stamp, (int)getpid(), n);
    const char *from = m->lpOriginator ? addr_of(m->lpOriginator) : "";
    const char *user = getenv("USER");
    if (*from) fprintf(f, "From: <%s>\r\n", from); else fprintf(f, "From: <%s@localhost>\r\n", user && *user ? user : "user");
    write_addrs(f, "To: ", m, MAPI_TO);
    write_addrs(f, "Cc: ", m, MAPI_CC);
    write_addrs(f, "Bcc: ", m, MAPI_BCC);
    fprintf(f, "Subject: %s\r\nDate: %s\r\nMIME-Version: 1.0\r\n", m->lpszSubject ? m->lpszSubject : "", date);
    fprintf(f, "Content-Type: multipart/mixed; boundary=\"%s\"\r\n\r\n", boundary);
    fprintf(f, "--%s\r\nContent-Type: text/plain; charset=utf-8\r\nContent-Transfer-Encoding: 8bit\r\n\r\n", boundary);
    write_text(f, m->lpszNoteText);
    int rc = SUCCESS_SUCCESS;
    for (uint32_t i = 0; i < m->nFileCount && rc == SUCCESS_SUCCESS; i++) {
        const MapiFileDesc *a = &m->lpFiles[i];
        to_unix(path, a->lpszPathName, sizeof path);
        const char *fn = a->lpszFileName && *a->lpszFileName ? a->lpszFileName : path;
        const char *s1 = strrchr(fn, '/'), *s2 = strrchr(fn, '\\');
        if (s2 > s1) s1 = s2;
        if (s1) fn = s1 + 1;
        FILE *in = fopen(path, "rb");
        if (!in) { rc = MAPI_E_ATTACHMENT_OPEN_FAILURE; break; }
        fprintf(f, "--%s\r\nContent-Type: application/octet-stream; name=\"%s\"\r\n"
                   "Content-Transfer-Encoding: base64\r\nContent-Disposition: attachment; filename=\"%s\"\r\n\r\n", boundary, fn, fn);
        write_base64(f, in);
        fclose(in);
    }
    fprintf(f, "--%s--\r\n", boundary);
    if (fclose(f) != 0 && rc == SUCCESS_SUCCESS) rc = MAPI_E_FAILURE;
    if (rc != SUCCESS_SUCCESS) { unlink(tmp); return rc; }
    return rename(tmp, name) == 0 ? SUCCESS_SUCCESS : MAPI_E_FAILURE;
}
