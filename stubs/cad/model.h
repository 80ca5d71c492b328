/* Stand-in for the CAD program behind mgdslink11.dll / mgdsfiler11.dll: the plain drawing model
 * shared by the link and filer stand-ins (one session's drawing, .man files, project files), its
 * plain text format (README.md, "Stand-ins formats") and the error record 013 reads back. */
#ifndef CAD_MODEL_H
#define CAD_MODEL_H
#include <stdint.h>
#include <stdio.h>

typedef uint16_t wch;                 /* Mono marshals CharSet.Unicode strings as UTF-16 */
typedef struct { double x, y, z; } Vec;
typedef struct { char *key, *val; } Att;
typedef struct { int n; Att *a; } Atts;
typedef struct { Vec p; double bulge; } Pt;
typedef struct { char *style; int n; Pt *p; } Prim;
typedef struct { int link; char *name; Atts atts; int np; Prim *prims; } Obj;
typedef struct { int link; char *name; int owned, temp; Atts atts; int no; Obj *objs; } Layer;
typedef struct { int num, link, status, colour; char *name; Atts opts; } Phase;
typedef struct { int handle, dim, dp; char *name, *units; Vec org, ang; double scale, zoom[4];
                 int nph; Phase *ph; } Wnd;
typedef struct { int kind; char *name, *xml; } StyleDef;   /* kind: 1 line, 2 char, 3 attribute */
typedef struct { char *tb, *tag, *text; int enabled, cursel; } TBItem;
typedef struct { int kind, expandable; char *name, *path; } Alias;
typedef struct { int nl; Layer *lay; int nw; Wnd *wnd; int ns; StyleDef *st; int nt; TBItem *tb;
                 int na; Alias *al; char *path; } Drawing;

/* errors: AppErrorType 0 with these AppError codes (013's Enums.cs) */
enum { E_NODOC = 205, E_PHASE = 206, E_ATTNOTDEF = 207, E_NOTFOUND = 208, E_ARG = 209 };
int fail(int code, const char *fmt, ...);
void clear_errors(void);
extern char err_text[1024];
extern int err_n, err_list[64];

/* strings */
char *xstrdup(const char *s);
void setstr(char **dst, const char *s);
char *u8(const wch *s);              /* UTF-16 -> UTF-8, kept until a later call reuses the slot */
int put16(wch *buf, int max, const char *s);   /* UTF-8 -> UTF-16 buffer of max, returns 1 */
int wild(const char *pat, const char *s);      /* * and ? match, case-blind for ASCII */
const char *att_get(Atts *a, const char *key);
void att_set(Atts *a, const char *key, const char *val);
void atts_free(Atts *a);
void *grow(void *p, int n, int size);          /* room for n+1 elements */

/* files */
FILE *xfopen(const char *path, const char *mode);   /* \ as /, case-blind file name */
Drawing *dwg_load(const char *path);     /* NULL when the file can't be read */
int dwg_read(Drawing *d, const char *path);
int dwg_save(Drawing *d, const char *path, int onlyWnd);
Layer *dwg_layer(Drawing *d, int link);
Layer *dwg_add_layer(Drawing *d, int link, const char *name);
Obj *lay_obj(Layer *l, int link);
Obj *lay_add_obj(Layer *l, int link, const char *name);
void obj_copy(Obj *dst, const Obj *src);
StyleDef *dwg_style(Drawing *d, int kind, const char *name);
void dwg_add_style(Drawing *d, int kind, const char *name, const char *xml);
void dwg_free(Drawing *d);
#endif
