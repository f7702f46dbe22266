/* Stand-in for the Windows DLL functions (user32, gdi32, kernel32, shell32, ole32, netapi32)
 * that AutoCADControl, Wizard and Alrevan declare and call. It is a stand-in, not Windows: it answers as one
 * 96-dpi 1280x1024 screen would, window calls on handles succeed (positions and styles are
 * remembered per handle), drawing calls draw nothing, and the path and file calls do the real
 * work on the local file system ('\' read as '/', a drive letter dropped, as MONO_IOMAP does). */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include <unistd.h>
#include <glob.h>
#include <sys/stat.h>

typedef struct { int left, top, right, bottom; } RECT;
typedef struct { int x, y; } POINT;

/* ---- windows: a small table of what the calls set on each handle ---- */
#define WS_DEFAULT 0x10CF0000 /* WS_VISIBLE | WS_OVERLAPPEDWINDOW */
static struct { int h, style, parent; RECT r; } wins[64];

static int win(int h) /* index of handle h, added on first use; -1 for handle 0 */
{
    int i, free_i = -1;
    if (h == 0) return -1;
    for (i = 0; i < 64; i++) {
        if (wins[i].h == h) return i;
        if (wins[i].h == 0 && free_i < 0) free_i = i;
    }
    if (free_i < 0) free_i = (unsigned)h % 64;
    wins[free_i].h = h; wins[free_i].style = WS_DEFAULT; wins[free_i].parent = 0;
    wins[free_i].r = (RECT){ 0, 0, 640, 480 };
    return free_i;
}

int FindWindowA(const char *cls, const char *title) { return 0; } /* no other program's window is open */
int FindWindowExA(int parent, int after, const char *cls, const char *title) { return 0; }

int ShowWindow(int h, int cmd) { return win(h) >= 0; }
int SetParent(int child, int parent)
{
    int i = win(child), old;
    if (i < 0) return 0;
    old = wins[i].parent; wins[i].parent = parent;
    return old ? old : 0x10010; /* the desktop */
}
int MoveWindow(int h, int x, int y, int w, int ht, int repaint)
{
    int i = win(h);
    if (i < 0) return 0;
    wins[i].r = (RECT){ x, y, x + w, y + ht };
    return 1;
}
int SetWindowPos(int h, int after, int x, int y, int cx, int cy, int flags)
{
    int i = win(h);
    RECT *r;
    if (i < 0) return 0;
    r = &wins[i].r;
    if (!(flags & 1)) { r->right = r->left + cx; r->bottom = r->top + cy; }       /* SWP_NOSIZE */
    if (!(flags & 2)) { r->right += x - r->left; r->bottom += y - r->top; r->left = x; r->top = y; } /* SWP_NOMOVE */
    return 1;
}
int GetWindowRect(int h, RECT *r)
{
    int i = win(h);
    if (i < 0) return 0;
    *r = wins[i].r;
    return 1;
}
int GetClientRect(int h, RECT *r)
{
    int i = win(h);
    if (i < 0) return 0;
    *r = (RECT){ 0, 0, wins[i].r.right - wins[i].r.left, wins[i].r.bottom - wins[i].r.top };
    return 1;
}
int GetSystemMetrics(int index) /* SM_CXSCREEN, SM_CYSCREEN, SM_CXFULLSCREEN, SM_CYFULLSCREEN, SM_MOUSEPRESENT */
{
    switch (index) { case 0: case 16: return 1280; case 1: case 17: return 1024; case 19: return 1; }
    return 0;
}
int GetWindowLongA(int h, int index) { int i = win(h); return i < 0 || index != -16 ? 0 : wins[i].style; }
int SetWindowLongA(int h, int index, int value)
{
    int i = win(h), old;
    if (i < 0 || index != -16) return 0;
    old = wins[i].style; wins[i].style = value;
    return old;
}
/* The windows here belong to no other process: the id 0 tells the caller there is none to end. */
unsigned GetWindowThreadProcessId(int h, unsigned *pid) { if (pid) *pid = 0; return 0; }
int PostMessageA(int h, int msg, int wparam, int *lparam) { return 1; }
int GetDC(int h) { return 0x2000 + (h & 0xfff); }
int ReleaseDC(int h, int dc) { return 1; }

/* The keyboard: a key is down when a stand-in (the CAD's Esc) has said so. */
static unsigned char keys[256];
void stub_set_key(int vk, int down) { keys[vk & 255] = down != 0; }
short GetAsyncKeyState(int vk) { return keys[vk & 255]; }

/* ---- gdi32: one 96-dpi screen; objects are numbered, nothing is drawn ---- */
static int next_obj = 0x3000;
static RECT rgns[256];
int GetDeviceCaps(int dc, int index)
{
    switch (index) {
    case 4: return 338; case 6: return 270;      /* HORZSIZE, VERTSIZE (mm) */
    case 8: return 1280; case 10: return 1024;   /* HORZRES, VERTRES */
    case 12: return 24; case 88: case 90: return 96; /* BITSPIXEL, LOGPIXELSX/Y */
    }
    return 0;
}
int CreatePen(int style, int width, int color) { return next_obj++; }
int CreateSolidBrush(int color) { return next_obj++; }
int CreateFontA(int h, int w, int e, int o, int weight, int i, int u, int s, int cs, int op, int cp, int q, int paf, const char *face) { return next_obj++; }
int SelectObject(int dc, int obj) { return 0x2fff; }
int DeleteObject(int obj) { return 1; }
int CreateRectRgn(int x1, int y1, int x2, int y2)
{
    int h = next_obj++;
    rgns[h & 255] = (RECT){ x1, y1, x2, y2 };
    return h;
}
int CreatePolygonRgn(const POINT *p, int n, int mode) /* kept as the polygon's bounding box */
{
    int i, h = CreateRectRgn(p[0].x, p[0].y, p[0].x, p[0].y);
    RECT *r = &rgns[h & 255];
    for (i = 1; i < n; i++) {
        if (p[i].x < r->left) r->left = p[i].x;
        if (p[i].x > r->right) r->right = p[i].x;
        if (p[i].y < r->top) r->top = p[i].y;
        if (p[i].y > r->bottom) r->bottom = p[i].y;
    }
    return h;
}
int RectInRegion(int rgn, const RECT *r)
{
    RECT *g = &rgns[rgn & 255];
    return r->left < g->right && g->left < r->right && r->top < g->bottom && g->top < r->bottom;
}
int FillRgn(int dc, int rgn, int brush) { return 1; }
int MoveToEx(int dc, int x, int y, POINT *old) { if (old) old->x = old->y = 0; return 1; }
int LineTo(int dc, int x, int y) { return 1; }
int Ellipse(int dc, int x1, int y1, int x2, int y2) { return 1; }
int Polygon(int dc, const POINT *p, int n) { return 1; }
int Arc(int dc, int x1, int y1, int x2, int y2, int x3, int y3, int x4, int y4) { return 1; }
int SetPixel(int dc, int x, int y, int color) { return color; }
int SetTextAlign(int dc, int flags) { return 0; }
int SetTextColor(int dc, int color) { return 0; }
int TextOutA(int dc, int x, int y, const char *s, int n) { return 1; }
int GetTextExtentPoint32A(int dc, const char *s, int n, POINT *size) /* 8x16 pixel characters */
{
    size->x = 8 * n; size->y = 16;
    return 1;
}

typedef struct { int height, ascent, descent, internal, external, ave, max, weight, overhang, aspx, aspy; unsigned char first, last, def, brk, italic, under, struck, pitch, charset; } TEXTMETRICA;
int GetTextMetricsA(int dc, TEXTMETRICA *tm) /* the same 8x16 pixel characters */
{
    memset(tm, 0, sizeof *tm);
    tm->height = 16; tm->ascent = 13; tm->descent = 3; tm->ave = tm->max = 8; tm->weight = 400;
    tm->aspx = tm->aspy = 96; tm->first = 32; tm->last = 255; tm->def = '?'; tm->brk = ' ';
    return 1;
}
int CloseMetaFile(int dc) { return next_obj++; } /* the (empty) metafile's handle */

/* ---- kernel32 and shell32: paths and files ---- */
int GetVersion(void) { return 0x1DB10106; } /* 6.1, build 7601 */

static void unix_path(const char *in, char *out, size_t n)
{
    size_t i;
    if (in && isalpha((unsigned char)in[0]) && in[1] == ':') in += 2;
    for (i = 0; in && in[i] && i + 1 < n; i++) out[i] = in[i] == '\\' ? '/' : in[i];
    out[i] = 0;
}
static int exists(const char *path)
{
    char p[4096];
    struct stat st;
    unix_path(path, p, sizeof p);
    return p[0] && stat(p, &st) == 0;
}

void Sleep(int ms) { usleep(ms > 0 ? (useconds_t)ms * 1000 : 0); }

int GetLongPathNameA(const char *shortp, char *longp, int n) /* no short names here: the path itself */
{
    int len = shortp ? (int)strlen(shortp) : 0;
    if (!exists(shortp)) return 0;
    if (len + 1 > n) return len + 1;
    memcpy(longp, shortp, len + 1);
    return len;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *out, int n, const char *file)
{
    char p[4096], line[1024], *s, *e;
    int in_app = 0, len;
    FILE *f;
    const char *val = def ? def : "";
    if (n <= 0) return 0;
    unix_path(file, p, sizeof p);
    if (app && key && (f = fopen(p, "r"))) {
        while (fgets(line, sizeof line, f)) {
            for (s = line; isspace((unsigned char)*s); s++) ;
            for (e = s + strlen(s); e > s && isspace((unsigned char)e[-1]); ) *--e = 0;
            if (*s == '[') {
                if ((e = strchr(s, ']'))) *e = 0;
                in_app = strcasecmp(s + 1, app) == 0;
            } else if (in_app && (e = strchr(s, '='))) {
                char *k = s, *ke = e;
                while (ke > k && isspace((unsigned char)ke[-1])) ke--;
                *ke = 0;
                if (strcasecmp(k, key) == 0) {
                    for (val = e + 1; isspace((unsigned char)*val); val++) ;
                    memmove(line, val, strlen(val) + 1); val = line;
                    break;
                }
            }
        }
        fclose(f);
    }
    len = (int)strlen(val);
    if (len > n - 1) len = n - 1;
    memcpy(out, val, len); out[len] = 0;
    return len;
}

typedef struct {
    int attributes, times[6], size_high, size_low, reserved0, reserved1;
    char name[256]; /* the callers' record holds 256 characters */
} FIND_DATA;
int FindFirstFileA(const char *pattern, FIND_DATA *fd)
{
    char p[4096];
    const char *base;
    glob_t g;
    struct stat st;
    unix_path(pattern, p, sizeof p);
    if (glob(p, 0, NULL, &g) != 0) return -1; /* INVALID_HANDLE_VALUE */
    stat(g.gl_pathv[0], &st);
    memset(fd, 0, sizeof *fd);
    fd->attributes = S_ISDIR(st.st_mode) ? 0x10 : 0x80;
    fd->size_low = (int)st.st_size; fd->size_high = (int)((long long)st.st_size >> 32);
    base = strrchr(g.gl_pathv[0], '/');
    strncpy(fd->name, base ? base + 1 : g.gl_pathv[0], sizeof fd->name - 1);
    globfree(&g);
    return 1;
}

/* Opens nothing on this screen: answers as ShellExecute does, 42 when the file or address is
 * there to open, 2 (file not found) when it is not. */
int ShellExecuteA(int h, const char *op, const char *file, const char *params, const char *dir, int show)
{
    if (file && (strstr(file, "://") || exists(file))) return 42;
    return 2;
}

/* ---- mapi32: no mail program here; MAPI_E_FAILURE ---- */
int MAPISendMail(void *session, void *ui, void *message, int flags, int reserved) { return 2; }

/* ---- ole32: the message filter is accepted; there was none before ---- */
int CoRegisterMessageFilter(void *filter, void **previous) { if (previous) *previous = 0; return 0; }

/* ---- netapi32: a network with no other computers ---- */
int NetServerEnum(void *server, int level, void **buf, int maxlen, int *read, int *total, int type, void *domain, void *resume)
{
    *buf = 0; *read = 0; *total = 0;
    return 0;
}
long long NetApiBufferFree(void **buf) { return 0; }
