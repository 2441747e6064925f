/*
 * Stand-in for GetDeviceCaps of Windows' gdi32.dll, which PrintModule.GetPrtMargin calls.
 * Mono maps gdi32.dll to libgdiplus, which lacks that entry; the program's App.config maps it
 * here instead. The build compiles this file with gcc into libgdi32.so beside the exe.
 *
 * Under Mono, Graphics.GetHdc() hands out libgdiplus' own graphics, so the device is that
 * graphics: its resolution and the page of its cairo surface (the pixels of a preview's bitmap,
 * the points of a print's PostScript page). The printer here is a PDF printer, which has no
 * unprintable border: the printable area is the whole page and the offsets are 0.
 */

/* libgdiplus' Graphics begins with its back end and its cairo context. */
typedef struct {
	int backend;
	void *ct;
} Graphics;

extern void *cairo_get_target (void *ct);
extern int cairo_surface_get_type (void *surface);
extern void cairo_clip_extents (void *ct, double *x1, double *y1, double *x2, double *y2);
extern int GdipGetDpiX (void *graphics, float *dpi);
extern int GdipGetDpiY (void *graphics, float *dpi);
extern int GdipGetDC (void *graphics, void **hdc);
extern int GdipReleaseDC (void *graphics, void *hdc);

#define CAIRO_SURFACE_TYPE_PS 2

#define HORZSIZE 4
#define VERTSIZE 6
#define HORZRES 8
#define VERTRES 10
#define PHYSICALWIDTH 110
#define PHYSICALHEIGHT 111

int
GetDeviceCaps (void *hdc, int index)
{
	void *ct = ((Graphics *) hdc)->ct;
	float dpix, dpiy;
	double x1, y1, x2, y2, width, height;

	/* While its HDC is out, libgdiplus answers nothing about the graphics (ObjectBusy). */
	GdipReleaseDC (hdc, hdc);
	GdipGetDpiX (hdc, &dpix);
	GdipGetDpiY (hdc, &dpiy);
	GdipGetDC (hdc, &hdc);

	/* Nothing is clipped yet when GetPrtMargin asks: the clip is the whole page. */
	cairo_clip_extents (ct, &x1, &y1, &x2, &y2);
	width = x2 - x1;
	height = y2 - y1;
	if (cairo_surface_get_type (cairo_get_target (ct)) == CAIRO_SURFACE_TYPE_PS) {
		width = width * dpix / 72;
		height = height * dpiy / 72;
	}

	switch (index) {
	case HORZRES:
	case PHYSICALWIDTH:
		return (int) (width + 0.5);
	case VERTRES:
	case PHYSICALHEIGHT:
		return (int) (height + 0.5);
	case HORZSIZE:
		return (int) (width * 25.4 / dpix + 0.5);
	case VERTSIZE:
		return (int) (height * 25.4 / dpiy + 0.5);
	default:
		/* PHYSICALOFFSETX and PHYSICALOFFSETY */
		return 0;
	}
}
