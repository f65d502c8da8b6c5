/* Stand-in for the Windows GDI32.dll, built as libGDI32.so for Mono. It has only the
 * functions the library's Module calls, and draws through cairo. Handles are small numbers
 * (table index + 1) of which only the low 32 bits are read, as 64-bit Windows does, because
 * the caller stores 8-byte handles in 4-byte slots that overlap. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <cairo.h>

enum { FREE, DC, BITMAP, FONT };
enum { MAXOBJ = 4096 };

typedef struct {
    int type;
    cairo_surface_t *surf;                  /* BITMAP */
    int size;                               /* FONT */
    char face[64];
    void *bitmap, *font;                    /* DC: selected objects (NULL = none/default) */
    unsigned color;
    int bkmode, x, y;
} Obj;

static Obj objs[MAXOBJ];

static void *new_obj(int type)
{
    for (int i = 0; i < MAXOBJ; i++)
        if (objs[i].type == FREE) {
            memset(&objs[i], 0, sizeof objs[i]);
            objs[i].type = type;
            return (void *)(uintptr_t)(i + 1);
        }
    return NULL;
}

static Obj *get(void *h, int type)
{
    uint32_t i = (uint32_t)(uintptr_t)h - 1;
    return i < MAXOBJ && objs[i].type == type ? &objs[i] : NULL;
}

void *CreateCompatibleDC(void *hdc)
{
    void *h = new_obj(DC);
    if (h) get(h, DC)->bkmode = 2;
    return h;
}

void *CreateDIBSection(void *hdc, const void *bmi, unsigned usage, void **bits, void *section, unsigned offset)
{
    const int32_t *hdr = bmi;
    cairo_surface_t *s = cairo_image_surface_create(CAIRO_FORMAT_RGB24, hdr[1], abs(hdr[2]));
    void *h = cairo_surface_status(s) == CAIRO_STATUS_SUCCESS ? new_obj(BITMAP) : NULL;
    if (!h) { cairo_surface_destroy(s); return NULL; }
    get(h, BITMAP)->surf = s;
    if (bits) *bits = cairo_image_surface_get_data(s);
    return h;
}

void *SelectObject(void *hdc, void *obj)
{
    Obj *dc = get(hdc, DC);
    void *old;
    if (!dc) return NULL;
    if (get(obj, BITMAP)) { old = dc->bitmap; dc->bitmap = obj; }
    else if (get(obj, FONT)) { old = dc->font; dc->font = obj; }
    else return NULL;
    return old;
}

/* Copies rows between a 24-bit DIB and the bitmap; to_dib picks the direction. */
static int copy_dib(void *hbm, unsigned start, unsigned lines, uint8_t *bits, const void *bmi, int to_dib)
{
    Obj *bm = get(hbm, BITMAP);
    if (!bm || !bits || !bmi) return 0;
    const int32_t *hdr = bmi;
    int w = cairo_image_surface_get_width(bm->surf), h = cairo_image_surface_get_height(bm->surf);
    int stride = hdr[1] * 3;  /* rows are width*3 bytes, as the library's frames are */
    int cw = hdr[1] < w ? hdr[1] : w, sstride = cairo_image_surface_get_stride(bm->surf);
    if (start >= (unsigned)h) return 0;
    if (lines > (unsigned)h - start) lines = h - start;
    cairo_surface_flush(bm->surf);
    uint8_t *data = cairo_image_surface_get_data(bm->surf);
    for (unsigned i = 0; i < lines; i++) {
        int row = hdr[2] > 0 ? h - 1 - (int)(start + i) : (int)(start + i);
        uint32_t *px = (uint32_t *)(data + (size_t)row * sstride);
        uint8_t *p = bits + (size_t)i * stride;
        for (int x = 0; x < cw; x++, p += 3)
            if (to_dib) {
                p[0] = px[x] & 0xff; p[1] = (px[x] >> 8) & 0xff; p[2] = (px[x] >> 16) & 0xff;
            } else
                px[x] = (uint32_t)p[2] << 16 | (uint32_t)p[1] << 8 | p[0];
    }
    if (!to_dib) cairo_surface_mark_dirty(bm->surf);
    return lines;
}

int SetDIBits(void *hdc, void *hbm, unsigned start, unsigned lines, const void *bits, const void *bmi, unsigned usage)
{
    return copy_dib(hbm, start, lines, (uint8_t *)bits, bmi, 0);
}

int GetDIBits(void *hdc, void *hbm, unsigned start, unsigned lines, void *bits, void *bmi, unsigned usage)
{
    return copy_dib(hbm, start, lines, bits, bmi, 1);
}

int SetBkMode(void *hdc, int mode)
{
    Obj *dc = get(hdc, DC);
    if (!dc) return 0;
    int old = dc->bkmode; dc->bkmode = mode;
    return old;
}

unsigned SetTextColor(void *hdc, unsigned color)
{
    Obj *dc = get(hdc, DC);
    if (!dc) return 0xFFFFFFFF;  /* CLR_INVALID */
    unsigned old = dc->color; dc->color = color;
    return old;
}

void *CreateFontA(int height, int width, int escapement, int orientation, int weight, unsigned italic,
                  unsigned underline, unsigned strikeout, unsigned charset, unsigned outPrecision,
                  unsigned clipPrecision, unsigned quality, unsigned pitchAndFamily, const char *face)
{
    void *h = new_obj(FONT);
    Obj *f = get(h, FONT);
    if (!f) return NULL;
    f->size = height ? abs(height) : 16;
    strncpy(f->face, face ? face : "", sizeof f->face - 1);
    return h;
}

int TextOutA(void *hdc, int x, int y, const char *str, int len)
{
    Obj *dc = get(hdc, DC), *bm = dc ? get(dc->bitmap, BITMAP) : NULL;
    if (!bm) return 0;
    Obj def = { .size = 16 }, *f = get(dc->font, FONT);
    if (!f) f = &def;  /* built-in default font: 16 px, normal, cairo's "sans" */
    char *buf = strndup(str, len > 0 ? len : 0);  /* Mono hands "ANSI" strings on as UTF-8 */
    cairo_t *cr = cairo_create(bm->surf);
    cairo_select_font_face(cr, f->face[0] ? f->face : "sans", CAIRO_FONT_SLANT_NORMAL, CAIRO_FONT_WEIGHT_NORMAL);
    cairo_set_font_size(cr, f->size);
    cairo_font_extents_t fe;
    cairo_text_extents_t te;
    cairo_font_extents(cr, &fe);
    cairo_text_extents(cr, buf, &te);
    if (dc->bkmode == 2) {
        cairo_set_source_rgb(cr, 1, 1, 1);
        cairo_rectangle(cr, x, y, te.x_advance, fe.ascent + fe.descent);
        cairo_fill(cr);
    }
    cairo_set_source_rgb(cr, (dc->color & 0xff) / 255.0, ((dc->color >> 8) & 0xff) / 255.0,
                         ((dc->color >> 16) & 0xff) / 255.0);
    cairo_move_to(cr, x, y + fe.ascent);
    cairo_show_text(cr, buf);
    cairo_destroy(cr);
    free(buf);
    return 1;
}

int MoveToEx(void *hdc, int x, int y, void *point)
{
    Obj *dc = get(hdc, DC);
    if (!dc) return 0;
    if (point) { ((int32_t *)point)[0] = dc->x; ((int32_t *)point)[1] = dc->y; }
    dc->x = x; dc->y = y;
    return 1;
}

int LineTo(void *hdc, int x, int y)
{
    Obj *dc = get(hdc, DC), *bm = dc ? get(dc->bitmap, BITMAP) : NULL;
    if (!bm) return 0;
    cairo_t *cr = cairo_create(bm->surf);
    cairo_set_antialias(cr, CAIRO_ANTIALIAS_NONE);
    cairo_set_line_width(cr, 1);
    cairo_set_source_rgb(cr, 0, 0, 0);
    cairo_move_to(cr, dc->x + 0.5, dc->y + 0.5);
    cairo_line_to(cr, x + 0.5, y + 0.5);
    cairo_stroke(cr);
    cairo_destroy(cr);
    dc->x = x; dc->y = y;
    return 1;
}

int DeleteObject(void *obj)
{
    Obj *o = get(obj, BITMAP);
    if (o) cairo_surface_destroy(o->surf);
    else if (!(o = get(obj, FONT))) return 0;
    o->type = FREE;
    return 1;
}

int DeleteDC(void *hdc)
{
    Obj *dc = get(hdc, DC);
    if (!dc) return 0;
    dc->type = FREE;
    return 1;
}
