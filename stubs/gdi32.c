/* Stand-in for the Windows Gdi32.dll functions that src/Form1.vb imports, CreateRoundRectRgn and DeleteObject.
 * Built into stubs/libGdi32.so, which Mono finds for "Gdi32.dll" through LD_LIBRARY_PATH.
 * Mono's Region.FromHrgn hands the handle to libgdiplus's GdipCreateRegionHrgn, which takes it as a
 * GpRegion and clones it, so this returns a libgdiplus region: the rounded rectangle of the given
 * bounds, its corners arcs of a nWidthEllipse x nHeightEllipse ellipse. */

typedef void GpPath;
typedef void GpRegion;

int GdipCreatePath(int fillMode, GpPath **path);
int GdipAddPathArcI(GpPath *path, int x, int y, int width, int height, float startAngle, float sweepAngle);
int GdipClosePathFigure(GpPath *path);
int GdipCreateRegionPath(GpPath *path, GpRegion **region);
int GdipDeletePath(GpPath *path);
int GdipDeleteRegion(GpRegion *region);

void *CreateRoundRectRgn(int nLeftRect, int nTopRect, int nRightRect, int nBottomRect,
                         int nWidthEllipse, int nHeightEllipse)
{
    GpPath *path = 0;
    GpRegion *region = 0;
    int w = nWidthEllipse, h = nHeightEllipse;

    if (GdipCreatePath(0, &path) != 0)
        return 0;
    GdipAddPathArcI(path, nLeftRect, nTopRect, w, h, 180, 90);
    GdipAddPathArcI(path, nRightRect - w, nTopRect, w, h, 270, 90);
    GdipAddPathArcI(path, nRightRect - w, nBottomRect - h, w, h, 0, 90);
    GdipAddPathArcI(path, nLeftRect, nBottomRect - h, w, h, 90, 90);
    GdipClosePathFigure(path);
    GdipCreateRegionPath(path, &region);
    GdipDeletePath(path);
    return region;
}

/* The handles given out above are libgdiplus regions, so deleting one frees that region. */
int DeleteObject(void *hObject)
{
    return hObject != 0 && GdipDeleteRegion(hObject) == 0;
}
