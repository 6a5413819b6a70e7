/* Stand-in for gdi32.dll (Windows): DeleteObject frees the bitmaps that the engine stand-in hands out (libgdiplus GpBitmap handles, or their copies below 2 GB); GetStockObject. */
#include <stdint.h>
#include <dlfcn.h>
#include <errno.h>
#include <stddef.h>
#include <string.h>
#include <sys/mman.h>

#define EXPORT __attribute__((visibility("default")))

/* The engine stand-in's bitmaps come from GdipCreateBitmapFromScan0, so freeing one is
   GdipDisposeImage. Stock objects are never freed, as on Windows. */
#define STOCK_BASE 0x5A0000
EXPORT int DeleteObject(void *obj)
{
    static int (*dispose)(void *);
    if (!obj) { errno = 87; return 0; }
    if ((uintptr_t)obj >= STOCK_BASE && (uintptr_t)obj <= STOCK_BASE + 19) return 1;
    if (!dispose) {
        void *g = dlopen("libgdiplus.so.0", RTLD_LAZY);
        if (g) dispose = (int (*)(void *))dlsym(g, "GdipDisposeImage");
    }
    /* a bitmap the engine handed out below 2 GB (see low_handle in flengine.c): its object, then the copy */
    char *m = (char *)obj - 32;
    if ((uintptr_t)obj < 0x80000000u && (uintptr_t)obj > 4096 + 32 && !memcmp(m, "FLLOWBMP", 8)) {
        void *b; size_t n; memcpy(&b, m + 8, sizeof b); memcpy(&n, m + 16, sizeof n);
        int ok = dispose && dispose(b) == 0; munmap(m, n + 32); return ok;
    }
    return dispose && dispose(obj) == 0;
}

/* Stock objects (brushes, pens, fonts 0..19) as fixed handles; others are invalid. */
EXPORT void *GetStockObject(int i)
{
    if (i < 0 || i > 19 || i == 9) return NULL;
    return (void *)(uintptr_t)(STOCK_BASE + i);
}
