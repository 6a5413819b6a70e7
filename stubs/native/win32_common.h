/* Stand-in for the Windows API DLLs (shared helpers): UTF-16 <-> UTF-8 and Windows paths for the win32_*.c stand-ins. */
#ifndef WIN32_COMMON_H
#define WIN32_COMMON_H
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <dirent.h>
#include <sys/stat.h>
#include <wctype.h>
#include <locale.h>

typedef uint16_t WCHAR16;

/* Next code point of a UTF-8 string. */
static uint32_t u8next(const unsigned char **pp)
{
    const unsigned char *p = *pp;
    uint32_t c = *p++;
    if (c >= 0xF0 && p[0] && p[1] && p[2]) { c = ((c & 7) << 18) | ((p[0] & 0x3F) << 12) | ((p[1] & 0x3F) << 6) | (p[2] & 0x3F); p += 3; }
    else if (c >= 0xE0 && p[0] && p[1]) { c = ((c & 0xF) << 12) | ((p[0] & 0x3F) << 6) | (p[1] & 0x3F); p += 2; }
    else if (c >= 0xC0 && p[0]) { c = ((c & 0x1F) << 6) | (p[0] & 0x3F); p += 1; }
    *pp = p;
    return c;
}

/* Compares two UTF-8 strings without regard to case (Unicode letters too), as Windows does. */
static int ci_cmp(const char *a, const char *b)
{
    static locale_t loc;
    if (!loc) loc = newlocale(LC_CTYPE_MASK, "C.UTF-8", (locale_t)0);
    const unsigned char *p = (const unsigned char *)a, *q = (const unsigned char *)b;
    while (*p && *q) {
        wint_t x = u8next(&p), y = u8next(&q);
        if (loc) { x = towlower_l(x, loc); y = towlower_l(y, loc); }
        else { x = towlower(x); y = towlower(y); }
        if (x != y) return x < y ? -1 : 1;
    }
    return *p ? 1 : *q ? -1 : 0;
}

/* UTF-16 (as Mono marshals a Unicode string) to a new UTF-8 string; NULL stays NULL. */
static char *w2u(const WCHAR16 *w)
{
    if (!w) return NULL;
    size_t n = 0;
    while (w[n]) n++;
    char *s = malloc(n * 3 + 1), *p = s;
    for (size_t i = 0; i < n; i++) {
        uint32_t c = w[i];
        if (c >= 0xD800 && c < 0xDC00 && i + 1 < n && w[i + 1] >= 0xDC00 && w[i + 1] < 0xE000) {
            c = 0x10000 + ((c - 0xD800) << 10) + (w[i + 1] - 0xDC00);
            i++;
        }
        if (c < 0x80) *p++ = (char)c;
        else if (c < 0x800) { *p++ = 0xC0 | (c >> 6); *p++ = 0x80 | (c & 0x3F); }
        else if (c < 0x10000) { *p++ = 0xE0 | (c >> 12); *p++ = 0x80 | ((c >> 6) & 0x3F); *p++ = 0x80 | (c & 0x3F); }
        else { *p++ = 0xF0 | (c >> 18); *p++ = 0x80 | ((c >> 12) & 0x3F); *p++ = 0x80 | ((c >> 6) & 0x3F); *p++ = 0x80 | (c & 0x3F); }
    }
    *p = 0;
    return s;
}

/* UTF-8 into a UTF-16 buffer of cap units (NUL included); returns units written without the NUL. */
static int u2w(const char *s, WCHAR16 *out, int cap)
{
    int n = 0;
    if (!out || cap <= 0) return 0;
    const unsigned char *p = (const unsigned char *)(s ? s : "");
    while (*p && n < cap - 1) {
        uint32_t c = *p++;
        if (c >= 0xF0 && p[0] && p[1] && p[2]) { c = ((c & 7) << 18) | ((p[0] & 0x3F) << 12) | ((p[1] & 0x3F) << 6) | (p[2] & 0x3F); p += 3; }
        else if (c >= 0xE0 && p[0] && p[1]) { c = ((c & 0xF) << 12) | ((p[0] & 0x3F) << 6) | (p[1] & 0x3F); p += 2; }
        else if (c >= 0xC0 && p[0]) { c = ((c & 0x1F) << 6) | (p[0] & 0x3F); p += 1; }
        if (c >= 0x10000) {
            if (n + 2 > cap - 1) break;
            c -= 0x10000;
            out[n++] = 0xD800 + (c >> 10);
            out[n++] = 0xDC00 + (c & 0x3FF);
        } else out[n++] = (WCHAR16)c;
    }
    out[n] = 0;
    return n;
}

/* Copy UTF-8 into a char buffer of cap bytes (NUL included); returns bytes written without the NUL. */
static int u2a(const char *s, char *out, int cap)
{
    if (!out || cap <= 0) return 0;
    int n = (int)strlen(s ? s : "");
    if (n > cap - 1) n = cap - 1;
    memcpy(out, s ? s : "", n);
    out[n] = 0;
    return n;
}

/* A Windows path as a Linux one: backslashes become slashes, a drive letter "C:" is dropped
   (the root is /), and each part that does not exist as written is matched without regard to
   case, as the Windows file system would. Returns a new string. */
static char *winpath(const char *in)
{
    if (!in) return NULL;
    char *s = strdup(in);
    for (char *p = s; *p; p++) if (*p == '\\') *p = '/';
    if (((s[0] >= 'A' && s[0] <= 'Z') || (s[0] >= 'a' && s[0] <= 'z')) && s[1] == ':')
        memmove(s, s + 2, strlen(s + 2) + 1);
    struct stat st;
    if (stat(s, &st) == 0 || !*s) return s;
    /* walk the parts, fixing case where the part is missing as written */
    size_t len = strlen(s);
    char *out = malloc(len + 2);
    out[0] = 0;
    const char *p = s;
    if (*p == '/') { strcpy(out, "/"); while (*p == '/') p++; }
    while (*p) {
        const char *e = strchr(p, '/');
        size_t n = e ? (size_t)(e - p) : strlen(p);
        size_t ol = strlen(out);
        memcpy(out + ol, p, n);
        out[ol + n] = 0;
        if (stat(out, &st) != 0) {
            out[ol] = 0;
            DIR *d = opendir(ol ? out : ".");
            struct dirent *de;
            int found = 0;
            while (d && (de = readdir(d))) {
                if (strlen(de->d_name) == n && strncasecmp(de->d_name, p, n) == 0) {
                    memcpy(out + ol, de->d_name, n);
                    found = 1;
                    break;
                }
            }
            if (d) closedir(d);
            if (!found) memcpy(out + ol, p, n);
            out[ol + n] = 0;
        }
        p += n;
        if (*p == '/') { strcat(out, "/"); while (*p == '/') p++; }
    }
    free(s);
    return out;
}
#endif
