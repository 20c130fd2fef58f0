/* Stand-in for recoio.dll, built as librecoio.so for Mono's DllImport: the members that Form1 calls,
 * doing the imaging work with libtiff, libjpeg, libxml2 and libgdiplus.
 *
 * Images are kept in a table; a handle is its slot number plus one. A handle of 0, or one that was
 * freed, does nothing and gives 0. Paths arrive as Form1 writes them (".\test.tif"): backslashes
 * become slashes.
 *
 * The scanner is a device and is not rebuilt: its plain stand-in has one sheet for each page of the
 * TIFF file named by the environment setting RECOIO_SCANNER, in order; unset or unreadable, it has
 * no sheet. What is done with the sheets (sampling, brightness, contrast, depth) is real work.
 *
 * IO_ShowImage under Mono: the DC that Form1 passes is the low half of libgdiplus' own Graphics
 * pointer (Graphics.GetHdc cut by IntPtr.ToInt32). The upper half is taken from a pointer that this
 * file mallocs on the same thread, and the image is drawn through libgdiplus. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <tiffio.h>
#include <jpeglib.h>
#include <libxml/parser.h>

/* libgdiplus, which Mono's System.Drawing has already started in this process */
int GdipCreateFromHDC(void *hdc, void **graphics);
int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, void *scan0, void **bitmap);
int GdipDrawImageRectI(void *graphics, void *image, int x, int y, int width, int height);
int GdipDisposeImage(void *image);
int GdipDeleteGraphics(void *graphics);
#define PixelFormat32bppARGB 0x0026200A

/* bits is 1 (one bit a pixel, 1 white), 8 (gray) or 24 (RGB); rows top down, stride bytes apart */
typedef struct { int w, h, bits, xres, yres, stride; unsigned char *px; } Image;

#define IMAGES 1024
#define SESSIONS 64
static Image *images[IMAGES];
static struct { int used; void (*callback)(int); } sessions[SESSIONS];

/* JPEG quality of the page images of a searchable PDF */
#define SEARCHABLE_QUALITY 80

static Image *new_image(int w, int h, int bits, int xres, int yres)
{
    Image *im = calloc(1, sizeof *im);
    im->w = w;
    im->h = h;
    im->bits = bits;
    im->xres = xres > 0 ? xres : 72;
    im->yres = yres > 0 ? yres : im->xres;
    im->stride = (w * bits + 7) / 8;
    im->px = calloc((size_t)im->stride * h, 1);
    return im;
}

static void free_image(Image *im)
{
    if (im)
        free(im->px);
    free(im);
}

static int add(Image *im)
{
    int i;
    for (i = 0; im && i < IMAGES; i++)
        if (!images[i]) {
            images[i] = im;
            return i + 1;
        }
    free_image(im);
    return 0;
}

static Image *get(int handle)
{
    return handle >= 1 && handle <= IMAGES ? images[handle - 1] : NULL;
}

static void get_rgb(const Image *im, int x, int y, int rgb[3])
{
    const unsigned char *p = im->px + (size_t)y * im->stride;
    if (im->bits == 1)
        rgb[0] = rgb[1] = rgb[2] = p[x >> 3] >> (7 - (x & 7)) & 1 ? 255 : 0;
    else if (im->bits == 8)
        rgb[0] = rgb[1] = rgb[2] = p[x];
    else {
        rgb[0] = p[3 * x];
        rgb[1] = p[3 * x + 1];
        rgb[2] = p[3 * x + 2];
    }
}

static int gray(const int rgb[3])
{
    return (299 * rgb[0] + 587 * rgb[1] + 114 * rgb[2] + 500) / 1000;
}

static void put_rgb(Image *im, int x, int y, const int rgb[3])
{
    unsigned char *p = im->px + (size_t)y * im->stride;
    if (im->bits == 1) {
        if (gray(rgb) >= 128)
            p[x >> 3] |= 0x80 >> (x & 7);
        else
            p[x >> 3] &= ~(0x80 >> (x & 7));
    } else if (im->bits == 8)
        p[x] = gray(rgb);
    else {
        p[3 * x] = rgb[0];
        p[3 * x + 1] = rgb[1];
        p[3 * x + 2] = rgb[2];
    }
}

static char *local(const char *name)
{
    char *path = strdup(name ? name : ""), *c;
    for (c = path; *c; c++)
        if (*c == '\\')
            *c = '/';
    return path;
}

static TIFF *open_tiff(const char *name, const char *mode)
{
    char *path = local(name);
    TIFF *t = TIFFOpen(path, mode);
    free(path);
    return t;
}

/* the current page of t, at its size, resolution and depth (1, 8 or 24) */
static Image *read_page(TIFF *t)
{
    uint32_t w = 0, h = 0, *rgba, *p;
    uint16_t bps = 1, spp = 1, photometric = 0, unit = RESUNIT_INCH;
    float xres = 0, yres = 0, scale;
    Image *im = NULL;
    int x, y, rgb[3];

    TIFFGetField(t, TIFFTAG_IMAGEWIDTH, &w);
    TIFFGetField(t, TIFFTAG_IMAGELENGTH, &h);
    TIFFGetFieldDefaulted(t, TIFFTAG_BITSPERSAMPLE, &bps);
    TIFFGetFieldDefaulted(t, TIFFTAG_SAMPLESPERPIXEL, &spp);
    TIFFGetField(t, TIFFTAG_PHOTOMETRIC, &photometric);
    TIFFGetFieldDefaulted(t, TIFFTAG_RESOLUTIONUNIT, &unit);
    TIFFGetField(t, TIFFTAG_XRESOLUTION, &xres);
    TIFFGetField(t, TIFFTAG_YRESOLUTION, &yres);
    scale = unit == RESUNIT_CENTIMETER ? 2.54f : 1;
    if (!w || !h || !(rgba = _TIFFmalloc((tmsize_t)w * h * 4)))
        return NULL;
    if (TIFFReadRGBAImageOriented(t, w, h, rgba, ORIENTATION_TOPLEFT, 0)) {
        im = new_image(w, h, spp >= 3 || photometric == PHOTOMETRIC_PALETTE ? 24 : bps == 1 ? 1 : 8,
                       (int)(xres * scale + 0.5f), (int)(yres * scale + 0.5f));
        for (y = 0, p = rgba; y < (int)h; y++)
            for (x = 0; x < (int)w; x++, p++) {
                rgb[0] = TIFFGetR(*p);
                rgb[1] = TIFFGetG(*p);
                rgb[2] = TIFFGetB(*p);
                put_rgb(im, x, y, rgb);
            }
    }
    _TIFFfree(rgba);
    return im;
}

static Image *load_tiff(const char *name, int page)
{
    TIFF *t = open_tiff(name, "r");
    Image *im = NULL;
    if (!t)
        return NULL;
    if (TIFFSetDirectory(t, page))
        im = read_page(t);
    TIFFClose(t);
    return im;
}

int IO_Init(const char *name, const char *key)
{
    int i;
    for (i = 0; i < SESSIONS; i++)
        if (!sessions[i].used) {
            sessions[i].used = 1;
            sessions[i].callback = NULL;
            return i + 1;
        }
    return 0;
}

void IO_Done(int session)
{
    if (session >= 1 && session <= SESSIONS)
        sessions[session - 1].used = 0;
}

int IO_LoadTIFImage(int session, const char *name, int page)
{
    return add(load_tiff(name, page));
}

void IO_GetImageInfo(int session, int handle, int *w, int *h, int *xres, int *yres, int *bits)
{
    Image *im = get(handle);
    *w = im ? im->w : 0;
    *h = im ? im->h : 0;
    *xres = im ? im->xres : 0;
    *yres = im ? im->yres : 0;
    *bits = im ? im->bits : 0;
}

/* each pixel of the 8-bit result is the mean gray of the block of the source that it covers */
int IO_GetScaleToGrayImage(int session, int handle, int zoom)
{
    Image *s = get(handle), *d;
    int w, h, x, y, sx, sy, x0, x1, y0, y1, rgb[3];
    long sum;
    if (!s || zoom <= 0)
        return 0;
    w = s->w * zoom / 100 > 0 ? s->w * zoom / 100 : 1;
    h = s->h * zoom / 100 > 0 ? s->h * zoom / 100 : 1;
    d = new_image(w, h, 8, s->xres * zoom / 100, s->yres * zoom / 100);
    for (y = 0; y < h; y++) {
        y0 = (long)y * s->h / h;
        y1 = (long)(y + 1) * s->h / h > y0 ? (long)(y + 1) * s->h / h : y0 + 1;
        for (x = 0; x < w; x++) {
            x0 = (long)x * s->w / w;
            x1 = (long)(x + 1) * s->w / w > x0 ? (long)(x + 1) * s->w / w : x0 + 1;
            for (sum = 0, sy = y0; sy < y1; sy++)
                for (sx = x0; sx < x1; sx++) {
                    get_rgb(s, sx, sy, rgb);
                    sum += gray(rgb);
                }
            d->px[(size_t)y * d->stride + x] = sum / ((x1 - x0) * (y1 - y0));
        }
    }
    return add(d);
}

void IO_FreeImage(int session, int handle)
{
    if (get(handle)) {
        free_image(images[handle - 1]);
        images[handle - 1] = NULL;
    }
}

void IO_ShowImage(int session, int handle, int dc, int x, int y)
{
    Image *im = get(handle);
    void *probe, *hdc, *graphics, *bitmap;
    uint32_t *argb;
    int i, j, rgb[3];
    if (!im || !dc)
        return;
    probe = malloc(1);
    hdc = (void *)(((uintptr_t)probe & ~(uintptr_t)0xffffffffu) | (uint32_t)dc);
    free(probe);
    argb = malloc((size_t)im->w * im->h * 4);
    for (j = 0; j < im->h; j++)
        for (i = 0; i < im->w; i++) {
            get_rgb(im, i, j, rgb);
            argb[(size_t)j * im->w + i] = 0xff000000u | rgb[0] << 16 | rgb[1] << 8 | rgb[2];
        }
    if (GdipCreateFromHDC(hdc, &graphics) == 0) {
        if (GdipCreateBitmapFromScan0(im->w, im->h, im->w * 4, PixelFormat32bppARGB, argb, &bitmap) == 0) {
            GdipDrawImageRectI(graphics, bitmap, x, y, im->w, im->h);
            GdipDisposeImage(bitmap);
        }
        GdipDeleteGraphics(graphics);
    }
    free(argb);
}

void IO_SaveTIFImage(int session, int handle, const char *name, int compression)
{
    Image *im = get(handle);
    TIFF *t;
    int y;
    if (!im || !(t = open_tiff(name, "w")))
        return;
    TIFFSetField(t, TIFFTAG_IMAGEWIDTH, im->w);
    TIFFSetField(t, TIFFTAG_IMAGELENGTH, im->h);
    TIFFSetField(t, TIFFTAG_BITSPERSAMPLE, im->bits == 24 ? 8 : im->bits);
    TIFFSetField(t, TIFFTAG_SAMPLESPERPIXEL, im->bits == 24 ? 3 : 1);
    TIFFSetField(t, TIFFTAG_PHOTOMETRIC, im->bits == 24 ? PHOTOMETRIC_RGB : PHOTOMETRIC_MINISBLACK);
    TIFFSetField(t, TIFFTAG_PLANARCONFIG, PLANARCONFIG_CONTIG);
    TIFFSetField(t, TIFFTAG_COMPRESSION, compression ? compression : COMPRESSION_NONE);
    TIFFSetField(t, TIFFTAG_XRESOLUTION, (double)im->xres);
    TIFFSetField(t, TIFFTAG_YRESOLUTION, (double)im->yres);
    TIFFSetField(t, TIFFTAG_RESOLUTIONUNIT, RESUNIT_INCH);
    TIFFSetField(t, TIFFTAG_ROWSPERSTRIP, TIFFDefaultStripSize(t, 0));
    for (y = 0; y < im->h; y++)
        TIFFWriteScanline(t, im->px + (size_t)y * im->stride, y, 0);
    TIFFClose(t);
}

/* PDF: the image as JPEG (gray, or RGB for 24 bits) */
static void jpeg(const Image *im, int quality, unsigned char **data, unsigned long *size)
{
    struct jpeg_compress_struct c;
    struct jpeg_error_mgr error;
    int comps = im->bits == 24 ? 3 : 1, x, y, rgb[3];
    unsigned char *row = malloc((size_t)im->w * comps);
    *data = NULL;
    *size = 0;
    c.err = jpeg_std_error(&error);
    jpeg_create_compress(&c);
    jpeg_mem_dest(&c, data, size);
    c.image_width = im->w;
    c.image_height = im->h;
    c.input_components = comps;
    c.in_color_space = comps == 3 ? JCS_RGB : JCS_GRAYSCALE;
    jpeg_set_defaults(&c);
    jpeg_set_quality(&c, quality, TRUE);
    jpeg_start_compress(&c, TRUE);
    for (y = 0; y < im->h; y++) {
        for (x = 0; x < im->w; x++) {
            get_rgb(im, x, y, rgb);
            if (comps == 3)
                memcpy(row + 3 * x, (unsigned char[]){ rgb[0], rgb[1], rgb[2] }, 3);
            else
                row[x] = gray(rgb);
        }
        jpeg_write_scanlines(&c, &row, 1);
    }
    jpeg_finish_compress(&c);
    jpeg_destroy_compress(&c);
    free(row);
}

/* a PDF string of UTF-8 text, in the Latin-1 range of WinAnsi; returns its number of characters */
static int pdf_string(FILE *f, const unsigned char *s)
{
    int n = 0, c;
    fputc('(', f);
    for (; *s; n++) {
        c = *s++;
        if (c >= 0x80) {
            c = (c == 0xc2 || c == 0xc3) && (*s & 0xc0) == 0x80 ? (c & 3) << 6 | (*s & 0x3f) : '?';
            while ((*s & 0xc0) == 0x80)
                s++;
        }
        if (c == '(' || c == ')' || c == '\\')
            fprintf(f, "\\%c", c);
        else if (c < 32 || c >= 127)
            fprintf(f, "\\%03o", c);
        else
            fputc(c, f);
    }
    fputc(')', f);
    return n;
}

static int attribute(xmlNodePtr node, const char *name)
{
    xmlChar *value = xmlGetProp(node, (const xmlChar *)name);
    int n = value ? atoi((const char *)value) : 0;
    xmlFree(value);
    return n;
}

/* the words of a <page> as invisible text (render mode 3) in Courier, stretched to their boxes */
static void text_layer(FILE *f, const Image *im, xmlNodePtr page)
{
    xmlNodePtr word;
    xmlChar *text;
    FILE *string;
    char *chars;
    size_t length;
    double size, x, y, width;
    int n;
    fprintf(f, "BT 3 Tr\n");
    for (word = page ? page->children : NULL; word; word = word->next) {
        if (word->type != XML_ELEMENT_NODE || xmlStrcmp(word->name, (const xmlChar *)"word"))
            continue;
        size = (attribute(word, "bottom") - attribute(word, "top")) * 72.0 / im->yres;
        x = attribute(word, "left") * 72.0 / im->xres;
        y = (im->h - attribute(word, "bottom")) * 72.0 / im->yres;
        width = (attribute(word, "right") - attribute(word, "left")) * 72.0 / im->xres;
        text = xmlNodeGetContent(word);
        string = open_memstream(&chars, &length);
        n = pdf_string(string, text);
        fclose(string);
        fprintf(f, "/F1 %.2f Tf %.2f Tz 1 0 0 1 %.2f %.2f Tm %s Tj\n", size > 0 ? size : 1,
                n && size > 0 ? 100 * width / (0.6 * size * n) : 100, x, y, chars);
        free(chars);
        xmlFree(text);
    }
    fprintf(f, "ET\n");
}

/* one page for each image, the size of the image at its resolution, with the words of the page
 * node (or none) over it; title (or NULL) becomes /Title */
static void write_pdf(const char *name, Image **page_images, xmlNodePtr *pages, int n, const char *title, int quality)
{
    char *path = local(name), *content;
    FILE *f = fopen(path, "wb"), *c;
    long *offsets = calloc(4 + 3 * n + 1, sizeof *offsets);
    unsigned char *data;
    unsigned long size;
    size_t length;
    int i, objects = 4 + 3 * n;
    free(path);
    if (!f) {
        free(offsets);
        return;
    }
    fprintf(f, "%%PDF-1.4\n");
    offsets[1] = ftell(f);
    fprintf(f, "1 0 obj\n<< /Type /Catalog /Pages 2 0 R >>\nendobj\n");
    offsets[2] = ftell(f);
    fprintf(f, "2 0 obj\n<< /Type /Pages /Count %d /Kids [", n);
    for (i = 0; i < n; i++)
        fprintf(f, " %d 0 R", 5 + 3 * i);
    fprintf(f, " ] >>\nendobj\n");
    offsets[3] = ftell(f);
    fprintf(f, "3 0 obj\n<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>\nendobj\n");
    offsets[4] = ftell(f);
    fprintf(f, "4 0 obj\n<< ");
    if (title) {
        fprintf(f, "/Title ");
        pdf_string(f, (const unsigned char *)title);
    }
    fprintf(f, " >>\nendobj\n");
    for (i = 0; i < n; i++) {
        const Image *im = page_images[i];
        double w = im->w * 72.0 / im->xres, h = im->h * 72.0 / im->yres;
        c = open_memstream(&content, &length);
        fprintf(c, "q %.2f 0 0 %.2f 0 0 cm /Im0 Do Q\n", w, h);
        if (pages)
            text_layer(c, im, pages[i]);
        fclose(c);
        offsets[5 + 3 * i] = ftell(f);
        fprintf(f, "%d 0 obj\n<< /Type /Page /Parent 2 0 R /MediaBox [0 0 %.2f %.2f] /Contents %d 0 R "
                "/Resources << /Font << /F1 3 0 R >> /XObject << /Im0 %d 0 R >> >> >>\nendobj\n",
                5 + 3 * i, w, h, 6 + 3 * i, 7 + 3 * i);
        offsets[6 + 3 * i] = ftell(f);
        fprintf(f, "%d 0 obj\n<< /Length %zu >>\nstream\n", 6 + 3 * i, length);
        fwrite(content, 1, length, f);
        fprintf(f, "\nendstream\nendobj\n");
        free(content);
        jpeg(im, quality, &data, &size);
        offsets[7 + 3 * i] = ftell(f);
        fprintf(f, "%d 0 obj\n<< /Type /XObject /Subtype /Image /Width %d /Height %d /ColorSpace /%s "
                "/BitsPerComponent 8 /Filter /DCTDecode /Length %lu >>\nstream\n",
                7 + 3 * i, im->w, im->h, im->bits == 24 ? "DeviceRGB" : "DeviceGray", size);
        fwrite(data, 1, size, f);
        fprintf(f, "\nendstream\nendobj\n");
        free(data);
    }
    length = ftell(f);
    fprintf(f, "xref\n0 %d\n0000000000 65535 f \n", objects + 1);
    for (i = 1; i <= objects; i++)
        fprintf(f, "%010ld 00000 n \n", offsets[i]);
    fprintf(f, "trailer\n<< /Size %d /Root 1 0 R /Info 4 0 R >>\nstartxref\n%zu\n%%%%EOF\n", objects + 1, length);
    fclose(f);
    free(offsets);
}

void IO_SavePDFImage(int session, int handle, const char *name, int quality)
{
    Image *im = get(handle);
    if (im)
        write_pdf(name, &im, NULL, 1, NULL, quality);
}

/* Every page of the TIFF, under the words of the XML's <page> of the same place:
 * <document><page><word left="" top="" right="" bottom="">text</word>...</page>...</document>,
 * boxes in the page's pixels. Nothing is written when either file can't be read. */
void IO_MakeSearchablePDF(int session, const char *tif, const char *xml, const char *pdf, const char *info)
{
    char *path = local(xml);
    xmlDocPtr doc = xmlReadFile(path, NULL, XML_PARSE_NONET);
    TIFF *t = doc ? open_tiff(tif, "r") : NULL;
    Image **pages;
    xmlNodePtr *words, node;
    int n = 0, i, count, ok = 1;
    free(path);
    if (!t) {
        xmlFreeDoc(doc);
        return;
    }
    count = TIFFNumberOfDirectories(t);
    pages = calloc(count, sizeof *pages);
    words = calloc(count, sizeof *words);
    for (; ok && n < count; n++)
        ok = TIFFSetDirectory(t, n) && (pages[n] = read_page(t));
    TIFFClose(t);
    node = xmlDocGetRootElement(doc) ? xmlDocGetRootElement(doc)->children : NULL;
    for (i = 0; node && i < count; node = node->next)
        if (node->type == XML_ELEMENT_NODE && !xmlStrcmp(node->name, (const xmlChar *)"page"))
            words[i++] = node;
    if (ok && count)
        write_pdf(pdf, pages, words, count, info, SEARCHABLE_QUALITY);
    for (i = 0; i < count; i++)
        free_image(pages[i]);
    free(pages);
    free(words);
    xmlFreeDoc(doc);
}

/* The scanner stand-in: sheet n is page n of the file named by RECOIO_SCANNER, NULL past the last. */
static Image *sheet(int n)
{
    const char *name = getenv("RECOIO_SCANNER");
    return name && *name ? load_tiff(name, n) : NULL;
}

typedef struct { int bits, resolution, contrast, brightness, adf, duplex; double width, height; } Scan;

/* The sheet sampled at the resolution over width x height points from its top-left corner, white
 * past its edges; brightness and contrast (-100 to 100, 0 leaves it) applied; brought to the depth. */
static Image *scan(const Image *s, const Scan *p)
{
    int w = (int)(p->width * p->resolution / 72 + 0.5), h = (int)(p->height * p->resolution / 72 + 0.5);
    int x, y, sx, sy, i, rgb[3], v;
    Image *d;
    if (w < 1 || h < 1)
        return NULL;
    d = new_image(w, h, p->bits <= 1 ? 1 : p->bits <= 8 ? 8 : 24, p->resolution, p->resolution);
    for (y = 0; y < h; y++)
        for (x = 0; x < w; x++) {
            sx = (long)x * s->xres / p->resolution;
            sy = (long)y * s->yres / p->resolution;
            if (sx < s->w && sy < s->h)
                get_rgb(s, sx, sy, rgb);
            else
                rgb[0] = rgb[1] = rgb[2] = 255;
            for (i = 0; i < 3; i++) {
                v = (rgb[i] - 128) * (100 + p->contrast) / 100 + 128 + p->brightness * 255 / 100;
                rgb[i] = v < 0 ? 0 : v > 255 ? 255 : v;
            }
            put_rgb(d, x, y, rgb);
        }
    return d;
}

/* a scanned page becomes a new image, handed to the session's callback */
static void hand_on(int session, Image *im)
{
    void (*callback)(int) = session >= 1 && session <= SESSIONS ? sessions[session - 1].callback : NULL;
    int handle = callback ? add(im) : 0;
    if (handle)
        callback(handle);
    else if (!callback)
        free_image(im);
}

/* This stand-in has its one scanner and shows no dialog: every session's scans use it. */
void IO_SelectScanner(int session, int window)
{
}

void IO_SetScannerCallback(int session, void (*callback)(int))
{
    if (session >= 1 && session <= SESSIONS)
        sessions[session - 1].callback = callback;
}

/* No UI here: every sheet, as it is, goes to the callback. Returns the number of pages. */
int IO_ScanImage(int session, int window)
{
    Image *s;
    int n;
    for (n = 0; (s = sheet(n)); n++)
        hand_on(session, s);
    return n;
}

/* ADF 0 is the flatbed, the first sheet; width and height in points. Returns 0 with no sheet. */
int IO_ScanImageWithParameters(int session, int bits, int resolution, int contrast, int brightness,
                               double width, double height, int adf, int duplex)
{
    Scan p = { bits, resolution, contrast, brightness, adf, duplex, width, height };
    Image *s = resolution > 0 ? sheet(0) : NULL;
    int handle = s ? add(scan(s, &p)) : 0;
    free_image(s);
    return handle;
}

/* One Name=value a line, named as IO_ScanImageWithParameters' parameters. A missing name keeps
 * the sheet's own value (Contrast, Brightness, ADF and Duplex: 0). ADF=1 scans every sheet, else
 * the first; each goes to the callback. Duplex is read and changes nothing on one-sided sheets.
 * Returns the number of pages. */
int IO_ScanImageTSPFile(int session, const char *name)
{
    Scan p = { -1, -1, 0, 0, 0, 0, -1, -1 }, q;
    char *path = local(name), line[256], key[64];
    FILE *f = fopen(path, "r");
    Image *s;
    double v;
    int n;
    free(path);
    if (!f)
        return 0;
    while (fgets(line, sizeof line, f))
        if (sscanf(line, " %63[^= \t] = %lf", key, &v) == 2) {
            if (!strcasecmp(key, "BitsPerPixel")) p.bits = (int)v;
            else if (!strcasecmp(key, "Resolution")) p.resolution = (int)v;
            else if (!strcasecmp(key, "Contrast")) p.contrast = (int)v;
            else if (!strcasecmp(key, "Brightness")) p.brightness = (int)v;
            else if (!strcasecmp(key, "Width")) p.width = v;
            else if (!strcasecmp(key, "Height")) p.height = v;
            else if (!strcasecmp(key, "ADF")) p.adf = (int)v;
            else if (!strcasecmp(key, "Duplex")) p.duplex = (int)v;
        }
    fclose(f);
    for (n = 0; (n == 0 || p.adf) && (s = sheet(n)); n++) {
        q = p;
        q.bits = p.bits < 0 ? s->bits : p.bits;
        q.resolution = p.resolution <= 0 ? s->xres : p.resolution;
        q.width = p.width < 0 ? s->w * 72.0 / s->xres : p.width;
        q.height = p.height < 0 ? s->h * 72.0 / s->yres : p.height;
        hand_on(session, scan(s, &q));
        free_image(s);
    }
    return n;
}
