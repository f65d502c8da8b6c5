/* Stand-in for one function of libgdiplus 6.1 (Mono's GDI+), built as libgdiplus-stub.so and
 * named for `gdiplus` in the Mono config that run.sh writes. libgdiplus keeps a 24-bit bitmap
 * at 4 bytes a pixel, so a Format24bppRgb bitmap on a caller's buffer (3 bytes a pixel) reads
 * wrong. Here such a bitmap is made on libgdiplus's own memory and the caller's rows are
 * copied in: the bitmap holds a copy. Every other call, and every other Gdip function through
 * this library's dependency on libgdiplus, is libgdiplus's own. */
#include <dlfcn.h>
#include <stdint.h>
#include <string.h>

enum { PixelFormat24bppRGB = 0x21808, ImageLockModeWrite = 2 };

typedef struct { int X, Y, Width, Height; } GpRect;

typedef struct {
    unsigned Width, Height;
    int Stride, PixelFormat;
    unsigned char *Scan0;
    uintptr_t Reserved;
    char private_fields[256];               /* libgdiplus's own fields follow the public ones */
} BitmapData;

typedef int (*CreateFromScan0)(int, int, int, int, unsigned char *, void **);

int GdipBitmapLockBits(void *, const GpRect *, unsigned, int, BitmapData *);
int GdipBitmapUnlockBits(void *, BitmapData *);

int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, unsigned char *scan0, void **bitmap)
{
    static CreateFromScan0 create;
    if (!create)
        create = (CreateFromScan0)dlsym(dlopen("libgdiplus.so.0", RTLD_LAZY), "GdipCreateBitmapFromScan0");
    if (format != PixelFormat24bppRGB || !scan0)
        return create(width, height, stride, format, scan0, bitmap);
    int status = create(width, height, 0, format, NULL, bitmap);
    if (status)
        return status;
    GpRect rect = { 0, 0, width, height };
    BitmapData data;
    status = GdipBitmapLockBits(*bitmap, &rect, ImageLockModeWrite, format, &data);
    if (status)
        return status;
    for (int y = 0; y < height; y++)
        memcpy(data.Scan0 + y * data.Stride, scan0 + y * stride, width * 3);
    return GdipBitmapUnlockBits(*bitmap, &data);
}
