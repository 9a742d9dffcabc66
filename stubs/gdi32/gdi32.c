/* Stand-in for the native module gdi32.dll as 080 Express calls it (APIs.vb, Module1.FloodFill): the
   brush, raster-mode, copy and flood-fill calls of HydroPictureBox's drawing on the picture's screen
   surface. Under Mono a device context from Graphics.GetHdc is libgdiplus's GpGraphics* itself, whose
   cairo context (the field after its back-end kind) is the surface these calls read and paint. A brush
   needs no memory: its handle holds its kind, hatch style and colour. FloodFill's device context comes
   as an Integer, only its low 32 bits: it is found among the device contexts the other calls have seen.
   Portable C, built by gcc; cairo is the libcairo.so.2 that libgdiplus has loaded. */
#include <dlfcn.h>
#include <stdint.h>
#include <stdlib.h>

#define EXPORT __attribute__((visibility("default")))

typedef struct cairo cairo_t;
typedef struct cairo_surface cairo_surface_t;

#define CAIRO_FUNCTIONS(F) \
    F(cairo_surface_t*, cairo_get_target, (cairo_t*)) \
    F(int, cairo_surface_get_type, (cairo_surface_t*)) \
    F(int, cairo_image_surface_get_width, (cairo_surface_t*)) \
    F(int, cairo_image_surface_get_height, (cairo_surface_t*)) \
    F(int, cairo_xlib_surface_get_width, (cairo_surface_t*)) \
    F(int, cairo_xlib_surface_get_height, (cairo_surface_t*)) \
    F(cairo_surface_t*, cairo_image_surface_create, (int, int, int)) \
    F(unsigned char*, cairo_image_surface_get_data, (cairo_surface_t*)) \
    F(int, cairo_image_surface_get_stride, (cairo_surface_t*)) \
    F(void, cairo_surface_flush, (cairo_surface_t*)) \
    F(void, cairo_surface_mark_dirty, (cairo_surface_t*)) \
    F(void, cairo_surface_destroy, (cairo_surface_t*)) \
    F(cairo_t*, cairo_create, (cairo_surface_t*)) \
    F(void, cairo_destroy, (cairo_t*)) \
    F(void, cairo_save, (cairo_t*)) \
    F(void, cairo_restore, (cairo_t*)) \
    F(void, cairo_identity_matrix, (cairo_t*)) \
    F(void, cairo_new_path, (cairo_t*)) \
    F(void, cairo_set_operator, (cairo_t*, int)) \
    F(void, cairo_set_source_surface, (cairo_t*, cairo_surface_t*, double, double)) \
    F(void, cairo_rectangle, (cairo_t*, double, double, double, double)) \
    F(void, cairo_fill, (cairo_t*)) \
    F(void, cairo_paint, (cairo_t*)) \
    F(void, cairo_mask_surface, (cairo_t*, cairo_surface_t*, double, double))
#define POINTER(type, name, params) static type (*name) params;
#define ROW(type, name, params) { #name, (void**)&name },
CAIRO_FUNCTIONS(POINTER)
static const struct { const char* name; void** slot; } cairo_table[] = { CAIRO_FUNCTIONS(ROW) { 0, 0 } };

enum { FORMAT_ARGB32 = 0, FORMAT_A8 = 2, SURFACE_IMAGE = 0, SURFACE_XLIB = 3, OPERATOR_SOURCE = 1 };
enum { DC_BRUSH = 18, WHITE_BRUSH = 0, NULL_BRUSH = 5, R2_COPYPEN = 13, SRCCOPY = 0xCC0020 };
#define CLR_INVALID 0xFFFFFFFFu
#define STOCK ((uintptr_t)0x20000000)
#define HATCH ((uintptr_t)0x40000000)

/* The head of libgdiplus's GpGraphics. */
struct gp_graphics { int backend; cairo_t* ct; };

/* A device context's state, as a new one starts: white stock brush, white DC brush colour, copy mode. */
struct dc { struct gp_graphics* graphics; uintptr_t brush; unsigned int colour; int rop; };
static struct dc dcs[16];
static unsigned int next_dc;

static int load_cairo(void)
{
    static int loaded;
    void* lib;
    int i;
    if (!loaded) {
        loaded = -1;
        lib = dlopen("libcairo.so.2", RTLD_LAZY);
        for (i = 0; lib && cairo_table[i].name; i++)
            if (!(*cairo_table[i].slot = dlsym(lib, cairo_table[i].name)))
                return 0;
        if (lib)
            loaded = 1;
    }
    return loaded > 0;
}

static struct dc* dc_of(void* hdc)
{
    struct dc* d;
    unsigned int i;
    for (i = 0; i < sizeof dcs / sizeof *dcs; i++)
        if (dcs[i].graphics == hdc && hdc)
            return &dcs[i];
    if (!hdc)
        return 0;
    d = &dcs[next_dc++ % (sizeof dcs / sizeof *dcs)];
    d->graphics = hdc;
    d->brush = STOCK | WHITE_BRUSH;
    d->colour = 0xFFFFFF;
    d->rop = R2_COPYPEN;
    return d;
}

/* The device context whose pointer has these low 32 bits. */
static struct dc* dc_of_low_bits(int hdc)
{
    unsigned int i;
    for (i = 0; i < sizeof dcs / sizeof *dcs; i++)
        if (dcs[i].graphics && (uint32_t)(uintptr_t)dcs[i].graphics == (uint32_t)hdc)
            return &dcs[i];
    return 0;
}

/* The device context's drawing surface and its size in pixels, or 0. */
static cairo_surface_t* surface_of(struct gp_graphics* graphics, int* width, int* height)
{
    cairo_surface_t* surface;
    if (!graphics || graphics->backend != 0 || !load_cairo())
        return 0;
    surface = cairo_get_target(graphics->ct);
    switch (cairo_surface_get_type(surface)) {
    case SURFACE_IMAGE:
        *width = cairo_image_surface_get_width(surface);
        *height = cairo_image_surface_get_height(surface);
        return surface;
    case SURFACE_XLIB:
        *width = cairo_xlib_surface_get_width(surface);
        *height = cairo_xlib_surface_get_height(surface);
        return surface;
    }
    return 0;
}

static int is_brush(uintptr_t h)
{
    return (h & ~(uintptr_t)0xFF) == STOCK || ((h & ~(uintptr_t)0x07FFFFFF) == HATCH && (h >> 24 & 7) <= 5);
}

/* A COLORREF (0x00BBGGRR) as a cairo pixel's colour (0x00RRGGBB), and back (the same swap). */
static unsigned int swap_rb(unsigned int c)
{
    return (c & 0xFF) << 16 | (c & 0xFF00) | (c >> 16 & 0xFF);
}

/* The brush's colour (0x00RRGGBB) at a device pixel; -1 where it paints nothing. A hatch brush's
   ground is the device context's background colour, white, as it is drawn opaque. */
static long brush_at(const struct dc* d, int x, int y)
{
    static const unsigned int greys[] = { 0xFFFFFF, 0xC0C0C0, 0x808080, 0x404040, 0x000000 };
    int horizontal = (y & 7) == 4, vertical = (x & 7) == 4, down = ((x - y) & 7) == 0, up = ((x + y) & 7) == 7;
    int on[] = { horizontal, vertical, down, up, horizontal || vertical, down || up };
    uintptr_t n = d->brush & 0xFF;
    if ((d->brush & HATCH) == HATCH)
        return on[d->brush >> 24 & 7] ? (long)swap_rb(d->brush & 0xFFFFFF) : 0xFFFFFF;
    if (n == DC_BRUSH)
        return swap_rb(d->colour & 0xFFFFFF);
    return n < NULL_BRUSH ? (long)greys[n] : -1;
}

/* A binary raster operation (R2_BLACK 1 .. R2_WHITE 16) of pen/brush p onto destination t: bit k of
   rop - 1 gives the result for (p, t) = (k >> 1, k & 1). */
static unsigned int mix(int rop, unsigned int p, unsigned int t)
{
    unsigned int f = rop - 1, r = 0;
    if (f & 1) r |= ~p & ~t;
    if (f & 2) r |= ~p & t;
    if (f & 4) r |= p & ~t;
    if (f & 8) r |= p & t;
    return r & 0xFFFFFF;
}

EXPORT void* GetStockObject(intptr_t object)
{
    return (object >= WHITE_BRUSH && object <= NULL_BRUSH) || object == DC_BRUSH ? (void*)(STOCK | object) : 0;
}

EXPORT void* CreateHatchBrush(int style, unsigned int colour)
{
    return style >= 0 && style <= 5 ? (void*)(HATCH | (uintptr_t)style << 24 | (colour & 0xFFFFFF)) : 0;
}

/* A brush holds no memory; a stock object is never deleted. */
EXPORT int DeleteObject(void* object)
{
    return is_brush((uintptr_t)object);
}

EXPORT void* SelectObject(void* hdc, void* object)
{
    struct dc* d = is_brush((uintptr_t)object) ? dc_of(hdc) : 0;
    uintptr_t old;
    if (!d)
        return 0;
    old = d->brush;
    d->brush = (uintptr_t)object;
    return (void*)old;
}

EXPORT unsigned int SetDCBrushColor(void* hdc, unsigned int colour)
{
    struct dc* d = dc_of(hdc);
    unsigned int old;
    if (!d)
        return CLR_INVALID;
    old = d->colour;
    d->colour = colour;
    return old;
}

EXPORT int SetROP2(void* hdc, int mode)
{
    struct dc* d = mode >= 1 && mode <= 16 ? dc_of(hdc) : 0;
    int old;
    if (!d)
        return 0;
    old = d->rop;
    d->rop = mode;
    return old;
}

/* Copies a rectangle of the source's surface onto the destination's (SRCCOPY). */
EXPORT int BitBlt(void* destination, int x, int y, int width, int height, void* source, int source_x, int source_y, unsigned int rop)
{
    int w, h;
    cairo_surface_t* from = surface_of(source, &w, &h);
    cairo_t* ct;
    if (rop != SRCCOPY || !from || !surface_of(destination, &w, &h))
        return 0;
    ct = ((struct gp_graphics*)destination)->ct;
    cairo_surface_flush(from);
    cairo_save(ct);
    cairo_identity_matrix(ct);
    cairo_new_path(ct);
    cairo_set_operator(ct, OPERATOR_SOURCE);
    cairo_set_source_surface(ct, from, x - source_x, y - source_y);
    cairo_rectangle(ct, x, y, width, height);
    cairo_fill(ct);
    cairo_restore(ct);
    cairo_surface_flush(cairo_get_target(ct));
    return 1;
}

/* Fills the area around the seed (device pixels) bounded by the given colour with the selected brush,
   in the device context's raster mode. 0 when the seed is outside the surface or on the boundary. */
EXPORT int FloodFill(int hdc, int x, int y, unsigned int boundary)
{
    struct dc* d = dc_of_low_bits(hdc);
    int w = 0, h = 0, stride, mask_stride, n = 0, i, px, py;
    cairo_surface_t* surface = d ? surface_of(d->graphics, &w, &h) : 0;
    cairo_surface_t *copy, *mask;
    cairo_t* ct;
    unsigned char *pixels, *filled;
    int* stack;
    long p;
    if (!surface || x < 0 || y < 0 || x >= w || y >= h)
        return 0;
    copy = cairo_image_surface_create(FORMAT_ARGB32, w, h);
    ct = cairo_create(copy);
    cairo_set_operator(ct, OPERATOR_SOURCE);
    cairo_set_source_surface(ct, surface, 0, 0);
    cairo_paint(ct);
    cairo_destroy(ct);
    cairo_surface_flush(copy);
    mask = cairo_image_surface_create(FORMAT_A8, w, h);
    cairo_surface_flush(mask);
    pixels = cairo_image_surface_get_data(copy);
    stride = cairo_image_surface_get_stride(copy);
    filled = cairo_image_surface_get_data(mask);
    mask_stride = cairo_image_surface_get_stride(mask);
#define PIXEL(px, py) ((uint32_t*)(pixels + (size_t)(py) * stride))[px]
    boundary = swap_rb(boundary & 0xFFFFFF);
    stack = malloc(sizeof(int) * ((size_t)4 * w * h + 1));
    if (stack && (PIXEL(x, y) & 0xFFFFFF) != boundary)
        stack[n++] = y * w + x;
    while (n > 0) {
        i = stack[--n];
        px = i % w;
        py = i / w;
        if (filled[py * mask_stride + px] || (PIXEL(px, py) & 0xFFFFFF) == boundary)
            continue;
        filled[py * mask_stride + px] = 0xFF;
        if (px > 0) stack[n++] = i - 1;
        if (px < w - 1) stack[n++] = i + 1;
        if (py > 0) stack[n++] = i - w;
        if (py < h - 1) stack[n++] = i + w;
    }
    for (py = 0; py < h; py++)
        for (px = 0; px < w; px++)
            if (filled[py * mask_stride + px]) {
                p = brush_at(d, px, py);
                if (p < 0)
                    filled[py * mask_stride + px] = 0;
                else
                    PIXEL(px, py) = 0xFF000000u | mix(d->rop, (unsigned int)p, PIXEL(px, py) & 0xFFFFFF);
            }
    i = filled[y * mask_stride + x] != 0;
    cairo_surface_mark_dirty(copy);
    cairo_surface_mark_dirty(mask);
    ct = d->graphics->ct;
    cairo_save(ct);
    cairo_identity_matrix(ct);
    cairo_set_operator(ct, OPERATOR_SOURCE);
    cairo_set_source_surface(ct, copy, 0, 0);
    cairo_mask_surface(ct, mask, 0, 0);
    cairo_restore(ct);
    cairo_surface_flush(surface);
    cairo_surface_destroy(copy);
    cairo_surface_destroy(mask);
    free(stack);
    return i;
#undef PIXEL
}
