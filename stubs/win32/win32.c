/* Stand-in for the user32/gdi32 calls that Module1 declares, for Mono on an X display.
   The desktop window is the X root window; a bitmap is a libgdiplus bitmap, so that
   Bitmap.FromHbitmap can copy it; BitBlt copies screen pixels into it with XGetImage. */
#include <stdint.h>
#include <stdlib.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>

typedef struct { int32_t left, top, right, bottom; } RECT;
typedef struct { Window win; void *bmp; } DC;

int GdipCreateBitmapFromScan0(int w, int h, int stride, int format, void *scan0, void **bmp);
int GdipBitmapSetPixel(void *bmp, int x, int y, uint32_t argb);
int GdipDisposeImage(void *img);

static Display *display;

void *GetDesktopWindow(void)
{
    if (!display)
        display = XOpenDisplay(NULL);
    return display ? (void *)DefaultRootWindow(display) : NULL;
}

static DC *new_dc(Window win)
{
    DC *dc = calloc(1, sizeof(DC));
    dc->win = win;
    return dc;
}

void *GetDC(void *hwnd) { return new_dc((Window)hwnd); }
void *GetWindowDC(void *hwnd) { return new_dc((Window)hwnd); }
void *CreateCompatibleDC(void *hdc) { return new_dc(0); }

int GetWindowRect(void *hwnd, RECT *rc)
{
    XWindowAttributes a;
    if (!display || !XGetWindowAttributes(display, (Window)hwnd, &a))
        return 0;
    rc->left = rc->top = 0;
    rc->right = a.width;
    rc->bottom = a.height;
    return 1;
}

void *CreateCompatibleBitmap(void *hdc, int w, int h)
{
    void *bmp = NULL;
    GdipCreateBitmapFromScan0(w, h, 0, 0x22009 /* 32bpp RGB */, NULL, &bmp);
    return bmp;
}

void *SelectObject(void *hdc, void *obj)
{
    void *old = ((DC *)hdc)->bmp;
    ((DC *)hdc)->bmp = obj;
    return old;
}

int BitBlt(void *dst, int x, int y, int w, int h, void *src, int xs, int ys, int rop)
{
    XImage *img = XGetImage(display, ((DC *)src)->win, xs, ys, w, h, AllPlanes, ZPixmap);
    if (!img)
        return 0;
    for (int j = 0; j < h; j++)
        for (int i = 0; i < w; i++)
            GdipBitmapSetPixel(((DC *)dst)->bmp, x + i, y + j, 0xFF000000 | XGetPixel(img, i, j));
    XDestroyImage(img);
    return 1;
}

void *DeleteDC(void *hdc)
{
    free(hdc);
    return (void *)1;
}

int ReleaseDC(void *hwnd, void *hdc)
{
    free(hdc);
    return 1;
}

int DeleteObject(void *obj) { return GdipDisposeImage(obj) == 0; }
