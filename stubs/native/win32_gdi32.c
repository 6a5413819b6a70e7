/* Stand-in for gdi32.dll (Windows): DeleteObject frees the bitmaps that the engine stand-in hands out (libgdiplus GpBitmap handles); GetStockObject. */
#include <stdint.h>
#include <dlfcn.h>
#include <errno.h>
#include <stddef.h>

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
    return dispose && dispose(obj) == 0;
}

/* Stock objects (brushes, pens, fonts 0..19) as fixed handles; others are invalid. */
EXPORT void *GetStockObject(int i)
{
    if (i < 0 || i > 19 || i == 9) return NULL;
    return (void *)(uintptr_t)(STOCK_BASE + i);
}
