/* DLL3: the program's surface engine for heights. It loads a triangulated surface (the points
 * file .cor/.dor: one point a line "x y z"; the triangles file .tri/.dri: one triangle a line,
 * the 0-based line numbers of its three points in the points file), sorts the triangles into
 * square cells, and answers the height at a point: planar interpolation inside the triangle
 * that holds it; outside every triangle, the height of the closest point within the search
 * radius (FindClosest) or the inverse-distance mean of the points within it
 * (EnableInterpolation), else -99999.99.
 * Heights come back as stored (topography and design store hundredths above the base level).
 * Handles are small numbers (1..MAXOBJ), so they fit the program's 32-bit Integer. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <math.h>

#define NOHEIGHT -99999.99f
#define MAXOBJ 64

typedef struct {
    int np, nt, nx, ny;
    double *x, *y, *z, minx, miny, cell;
    int *t;             /* 3 per triangle, 0-based */
    int *start, *list;  /* cell c holds list[start[c] .. start[c+1]-1] */
} Surface;

static Surface *objs[MAXOBJ + 1];

static Surface *get(int h) { return (h > 0 && h <= MAXOBJ) ? objs[h] : NULL; }

static void clear(Surface *s)
{
    free(s->x); free(s->y); free(s->z); free(s->t); free(s->start); free(s->list);
    memset(s, 0, sizeof *s);
}

int CreateDll3(void)
{
    int h;
    for (h = 1; h <= MAXOBJ; h++)
        if (!objs[h]) { objs[h] = calloc(1, sizeof(Surface)); return h; }
    return 0;
}

void DestroyDll3(int h)
{
    Surface *s = get(h);
    if (!s) return;
    clear(s); free(s); objs[h] = NULL;
}

static FILE *open_path(const char *name) /* Windows path: '\' read as '/', drive letter dropped */
{
    char p[1024];
    size_t i;
    if (!name) return NULL;
    if (strlen(name) > 1 && name[1] == ':') name += 2;
    strncpy(p, name, sizeof p - 1); p[sizeof p - 1] = 0;
    for (i = 0; p[i]; i++) if (p[i] == '\\') p[i] = '/';
    return fopen(p, "r");
}

/* Reads the rows of three numbers of a file into a growing array; returns the row count. */
static int read_rows(const char *name, double **out)
{
    FILE *f = open_path(name);
    char line[512], *p, *e;
    int n = 0, cap = 0, k;
    double v[3];
    *out = NULL;
    if (!f) return -1;
    while (fgets(line, sizeof line, f)) {
        for (p = line; *p; p++) if (*p == ',' || *p == '\t') *p = ' ';
        for (k = 0, p = line; k < 3; k++, p = e) {
            v[k] = strtod(p, &e);
            if (e == p) break;
        }
        if (k < 3) continue;
        if (n == cap) { cap = cap ? cap * 2 : 256; *out = realloc(*out, cap * 3 * sizeof(double)); }
        memcpy(*out + 3 * n++, v, sizeof v);
    }
    fclose(f);
    return n;
}

static int cell_of(Surface *s, double x, double y, int *cx, int *cy)
{
    *cx = (int)floor((x - s->minx) / s->cell);
    *cy = (int)floor((y - s->miny) / s->cell);
    return *cx >= 0 && *cy >= 0 && *cx < s->nx && *cy < s->ny;
}

int LoadDataAndCreateCellsDll3(int h, const char *corfile, const char *trifile)
{
    Surface *s = get(h);
    double *pts, *tri, maxx, maxy, w, hgt;
    int np, nt, i, j, k, c, cx0, cy0, cx1, cy1, *fill;
    if (!s) return 0;
    clear(s);
    np = read_rows(corfile, &pts);
    nt = read_rows(trifile, &tri);
    if (np <= 0 || nt <= 0) { free(pts); free(tri); return 0; }
    s->np = np;
    s->x = malloc(np * sizeof(double)); s->y = malloc(np * sizeof(double)); s->z = malloc(np * sizeof(double));
    for (i = 0; i < np; i++) { s->x[i] = pts[3 * i]; s->y[i] = pts[3 * i + 1]; s->z[i] = pts[3 * i + 2]; }
    s->t = malloc(nt * 3 * sizeof(int));
    for (i = 0, j = 0; i < nt; i++) {
        int a = (int)tri[3 * i], b = (int)tri[3 * i + 1], d = (int)tri[3 * i + 2];
        if (a < 0 || b < 0 || d < 0 || a >= np || b >= np || d >= np) continue;
        s->t[3 * j] = a; s->t[3 * j + 1] = b; s->t[3 * j + 2] = d; j++;
    }
    s->nt = nt = j;
    free(pts); free(tri);
    s->minx = maxx = s->x[0]; s->miny = maxy = s->y[0];
    for (i = 1; i < np; i++) {
        if (s->x[i] < s->minx) s->minx = s->x[i];
        if (s->x[i] > maxx) maxx = s->x[i];
        if (s->y[i] < s->miny) s->miny = s->y[i];
        if (s->y[i] > maxy) maxy = s->y[i];
    }
    /* about two triangles a cell */
    w = maxx - s->minx; hgt = maxy - s->miny;
    s->cell = sqrt((w * hgt > 0 ? w * hgt : (w + hgt) * (w + hgt) + 1) / (nt / 2.0 + 1));
    if (s->cell <= 0) s->cell = 1;
    s->nx = (int)(w / s->cell) + 1; s->ny = (int)(hgt / s->cell) + 1;
    s->start = calloc(s->nx * s->ny + 1, sizeof(int));
    for (k = 0; k < 2; k++) { /* pass 0 counts, pass 1 fills */
        fill = k ? calloc(s->nx * s->ny, sizeof(int)) : NULL;
        if (k) {
            for (c = 0; c < s->nx * s->ny; c++) s->start[c + 1] += s->start[c];
            s->list = malloc((s->start[s->nx * s->ny] + 1) * sizeof(int));
        }
        for (i = 0; i < nt; i++) {
            int *v = s->t + 3 * i, a, b;
            double x0 = s->x[v[0]], x1 = x0, y0 = s->y[v[0]], y1 = y0;
            for (j = 1; j < 3; j++) {
                if (s->x[v[j]] < x0) x0 = s->x[v[j]];
                if (s->x[v[j]] > x1) x1 = s->x[v[j]];
                if (s->y[v[j]] < y0) y0 = s->y[v[j]];
                if (s->y[v[j]] > y1) y1 = s->y[v[j]];
            }
            cell_of(s, x0, y0, &cx0, &cy0); cell_of(s, x1, y1, &cx1, &cy1);
            if (cx1 >= s->nx) cx1 = s->nx - 1;
            if (cy1 >= s->ny) cy1 = s->ny - 1;
            for (b = cy0; b <= cy1; b++)
                for (a = cx0; a <= cx1; a++) {
                    c = b * s->nx + a;
                    if (k) s->list[s->start[c] + fill[c]++] = i; else s->start[c + 1]++;
                }
        }
        free(fill);
    }
    return 1;
}

/* Planar height in triangle i at (x, y); 1 when the point lies in it (edges included). */
static int in_triangle(Surface *s, int i, double x, double y, double *z)
{
    int *v = s->t + 3 * i;
    double ax = s->x[v[0]], ay = s->y[v[0]], bx = s->x[v[1]], by = s->y[v[1]], cx = s->x[v[2]], cy = s->y[v[2]];
    double d = (by - cy) * (ax - cx) + (cx - bx) * (ay - cy), l1, l2, l3, eps = 1e-9;
    if (d == 0) return 0;
    l1 = ((by - cy) * (x - cx) + (cx - bx) * (y - cy)) / d;
    l2 = ((cy - ay) * (x - cx) + (ax - cx) * (y - cy)) / d;
    l3 = 1 - l1 - l2;
    if (l1 < -eps || l2 < -eps || l3 < -eps) return 0;
    *z = l1 * s->z[v[0]] + l2 * s->z[v[1]] + l3 * s->z[v[2]];
    return 1;
}

float GetHeightDll3(int h, double x, double y, short EnableInterpolation, short FindClosest, double SearchRadius)
{
    Surface *s = get(h);
    int cx, cy, c, k, i, found = 0;
    double z, best = -1, d, sw = 0, swz = 0, bz = 0;
    if (!s || s->nt == 0) return NOHEIGHT;
    if (cell_of(s, x, y, &cx, &cy)) {
        c = cy * s->nx + cx;
        for (k = s->start[c]; k < s->start[c + 1]; k++)
            if (in_triangle(s, s->list[k], x, y, &z)) return (float)z;
    }
    if (!FindClosest && !EnableInterpolation) return NOHEIGHT;
    for (i = 0; i < s->np; i++) {
        d = hypot(s->x[i] - x, s->y[i] - y);
        if (d > SearchRadius) continue;
        if (d < 1e-9) return (float)s->z[i];
        found = 1;
        if (best < 0 || d < best) { best = d; bz = s->z[i]; }
        sw += 1 / d; swz += s->z[i] / d;
    }
    if (!found) return NOHEIGHT;
    return (float)(FindClosest ? bz : swz / sw);
}
