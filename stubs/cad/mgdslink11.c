/* Stand-in for the CAD program's link library mgdslink11.dll: one CAD session in the calling
 * process with one drawing in memory (model.h). The drawing is read from $CADSTUB_DRAWING when the
 * first conversation starts and written back there when the last one stops; GetArg takes its
 * picks from $CADSTUB_PICKS; CreateLinkedLayer loads layers from the project file
 * $CADSTUB_PROJECT. Formats: README.md, "Stand-in formats". Only the calls 013 makes for its
 * programs are here. */
#include "model.h"
#include <math.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

static Drawing *D;
static int conv, cur_w = -1, cur_ph = -1, cur_lay, cur_obj, cur_prim = -1, sel_mode = 1, nsel, next_handle = 101;
static int sel[256][2], scan[4];
static char *set_ls, *set_cs;
static FILE *picks;

#define CONV(r) if (!conv || !D) { fail(E_NODOC, "%s: no conversation with the session", __func__); return r; }
#define NEED(c, what, r) CONV(r) if (!(c)) { fail(E_NODOC, "%s: no current %s", __func__, what); return r; }

static Wnd *W(void) { return D && cur_w >= 0 && cur_w < D->nw ? &D->wnd[cur_w] : NULL; }
static Phase *PH(void) { Wnd *w = W(); return w && cur_ph >= 0 && cur_ph < w->nph ? &w->ph[cur_ph] : NULL; }
static Layer *L(void) { return D ? dwg_layer(D, cur_lay) : NULL; }
static Obj *O(void) { return lay_obj(L(), cur_obj); }
static Prim *P(void) { Obj *o = O(); return o && cur_prim >= 0 && cur_prim < o->np ? &o->prims[cur_prim] : NULL; }

/* current axes (origin, angles in degrees about z) <-> world */
static Vec rot(Vec v, double deg)
{
    double a = deg * M_PI / 180, c = cos(a), s = sin(a);
    return (Vec){ v.x * c - v.y * s, v.x * s + v.y * c, v.z };
}
static Vec world(Vec v)
{
    Wnd *w = W();
    if (!w) return v;
    v = rot(v, w->ang.z);
    return (Vec){ v.x + w->org.x, v.y + w->org.y, v.z + w->org.z };
}
static Vec local(Vec v)
{
    Wnd *w = W();
    return w ? rot((Vec){ v.x - w->org.x, v.y - w->org.y, v.z - w->org.z }, -w->ang.z) : v;
}

static int max_link(Drawing *d)
{
    int m = 0;
    for (int i = 0; d && i < d->nl; i++) if (d->lay[i].link > m) m = d->lay[i].link;
    return m;
}

static int next_obj_link(Layer *l)
{
    int m = 0;
    for (int i = 0; i < l->no; i++) if (l->objs[i].link > m) m = l->objs[i].link;
    return m + 1;
}

static int layer_shown(int link)
{
    Wnd *w = W();
    if (!w) return 1;
    for (int i = 0; i < w->nph; i++) if (w->ph[i].link == link && w->ph[i].status != 4) return 1;
    return 0;
}

static void select_phase_of(int link)
{
    Wnd *w = W();
    for (int i = 0; w && i < w->nph; i++) if (w->ph[i].link == link) { cur_ph = i; return; }
}

static void set_window(int i)
{
    cur_w = i; cur_ph = -1;
    Wnd *w = W();
    for (int j = 0; w && j < w->nph; j++)
        if (w->ph[j].link > 0 && (cur_ph < 0 || (w->ph[j].status == 1 && w->ph[cur_ph].status != 1))) cur_ph = j;
    if (PH()) cur_lay = PH()->link;
    else if (!L() && D->nl) cur_lay = D->lay[0].link;
    cur_obj = 0; cur_prim = -1;
}

static void add_window(Wnd *w)
{
    D->wnd = grow(D->wnd, D->nw, sizeof(Wnd));
    w->handle = next_handle++;
    D->wnd[D->nw++] = *w;
}

static Phase *add_phase(int link, int colour, const char *name)
{
    Wnd *w = W();
    int num = 0;
    for (int i = 0; i < w->nph; i++) if (w->ph[i].num > num) num = w->ph[i].num;
    w->ph = grow(w->ph, w->nph, sizeof(Phase));
    Phase *p = &w->ph[w->nph];
    memset(p, 0, sizeof *p);
    p->num = num + 1; p->link = link; p->status = 1; p->colour = colour; p->name = xstrdup(name);
    cur_ph = w->nph++;
    cur_lay = link; cur_obj = 0; cur_prim = -1;
    return p;
}

/* a project layer (from $CADSTUB_PROJECT) copied into the session's store */
static Layer *load_project_layer(int link)
{
    const char *prj = getenv("CADSTUB_PROJECT");
    Drawing *p = prj ? dwg_load(prj) : NULL;
    Layer *src = p ? dwg_layer(p, link) : NULL, *l = NULL;
    if (src) {
        l = dwg_add_layer(D, link, src->name);
        l->temp = 1;   /* the project keeps it: not written back with the session's drawing */
        for (int i = 0; i < src->atts.n; i++) att_set(&l->atts, src->atts.a[i].key, src->atts.a[i].val);
        for (int i = 0; i < src->no; i++) obj_copy(lay_add_obj(l, src->objs[i].link, src->objs[i].name), &src->objs[i]);
        for (int i = 0; i < p->ns; i++)
            if (!dwg_style(D, p->st[i].kind, p->st[i].name)) dwg_add_style(D, p->st[i].kind, p->st[i].name, p->st[i].xml);
    }
    if (p) dwg_free(p);
    return l;
}

static void remove_obj(Layer *l, int link);

/* ---- errors ---- */
int CadClearErrors(void) { clear_errors(); return 1; }
int CadGetErrorTextWF(wch *b, int max) { return put16(b, max, err_text); }
int CadGetNumErrorsOccurred(void) { return err_n; }
int CadGetErrorsOccurred(int *list, int max)
{
    for (int i = 0; i < 2 * (max < err_n ? max : err_n); i++) list[i] = err_list[i];
    return 1;
}
int CadErrorOccurred(int type, int code)
{
    for (int i = 0; i < err_n; i++) if (err_list[2 * i] == type && err_list[2 * i + 1] == code) return 1;
    return 0;
}

/* ---- session and conversation ---- */
int CadGetSessionCount(void) { return getenv("CADSTUB_DRAWING") ? 1 : 0; }
int CadGetSessionIDs(int *ids, int max)
{
    if (!CadGetSessionCount() || max < 1) return 0;
    ids[0] = getpid();
    return 1;
}

int CadConvStartEx(int session, int refCount, int timeout)
{
    const char *path = getenv("CADSTUB_DRAWING");
    if (!path || (session && session != getpid())) return fail(E_NOTFOUND, "CadConvStartEx: no session %d is running", session);
    if (D && !conv && strcmp(D->path, path)) {   /* another drawing named: the session opens it */
        dwg_free(D);
        D = NULL; nsel = 0; cur_lay = 0;
    }
    if (!D) {
        D = dwg_load(path);
        if (!D) { D = calloc(1, sizeof *D); D->path = xstrdup(path); }
        for (int i = 0; i < D->nw; i++) D->wnd[i].handle = next_handle++;
        setstr(&set_ls, ""); setstr(&set_cs, "");
        for (int i = D->ns - 1; i >= 0; i--)   /* the first line and char styles are the set ones */
            if (D->st[i].kind < 3) setstr(D->st[i].kind == 1 ? &set_ls : &set_cs, D->st[i].name);
        set_window(D->nw ? 0 : -1);
    }
    conv++;
    return 1;
}

int CadConvStop(void)
{
    if (conv > 0 && --conv == 0 && D) dwg_save(D, D->path, 0);
    return 1;
}

/* ---- layers, objects, primitives ---- */
int CadCurLayLink(int link)
{
    CONV(0)
    if (!dwg_layer(D, link)) return fail(E_NOTFOUND, "CadCurLayLink: no layer %d", link);
    cur_lay = link; cur_obj = 0; cur_prim = -1;
    return 1;
}
int CadSetLayer(int link) { if (!CadCurLayLink(link)) return 0; select_phase_of(link); return 1; }
int CadOwnLayer(int link)
{
    CONV(0)
    Layer *l = dwg_layer(D, link);
    if (!l) return fail(E_NOTFOUND, "CadOwnLayer: no layer %d", link);
    l->owned = 1;
    return 1;
}
int CadCurObjLink(int link)
{
    NEED(L(), "layer", 0)
    if (!lay_obj(L(), link)) return fail(E_NOTFOUND, "CadCurObjLink: no object %d", link);
    cur_obj = link; cur_prim = O()->np - 1;
    return 1;
}
int CadCurObject(int llink, int olink) { return CadCurLayLink(llink) && CadCurObjLink(olink); }
int CadGetCurLayLink(void) { CONV(-1) return L() ? cur_lay : 0; }
int CadGetCurObjLink(void) { CONV(-1) return O() ? cur_obj : 0; }
int CadGetSetLayLink(void) { return CadGetCurLayLink(); }
int CadGetSetObjLink(void) { return CadGetCurObjLink(); }
int CadGetCurLayNameWF(wch *b, int max) { NEED(L(), "layer", 0) return put16(b, max, L()->name); }

int CadCreateLayerW(const wch *name, const wch *alias)
{
    NEED(W(), "window", 0)
    int link = max_link(D) + 1;
    dwg_add_layer(D, link, u8(name));
    add_phase(link, 1, u8(name));
    return 1;
}

int CadCreateTempLayerW(const wch *name)
{
    CONV(0)
    Layer *l = dwg_add_layer(D, max_link(D) + 1, u8(name));
    l->temp = 1;
    cur_lay = l->link; cur_obj = 0; cur_prim = -1;
    return cur_lay;
}

int CadCreateLinkedLayer(int link, int colour)
{
    NEED(W(), "window", 0)
    Layer *l = dwg_layer(D, link);
    if (!l && !(l = load_project_layer(link))) return fail(E_NOTFOUND, "CadCreateLinkedLayer: no project layer %d", link);
    add_phase(link, colour, l->name);
    return 1;
}

int CadDeleteLayer(int link, int save)
{
    CONV(0)
    Layer *l = dwg_layer(D, link);
    if (!l) return fail(E_NOTFOUND, "CadDeleteLayer: no layer %d", link);
    for (int i = 0; i < D->nw; i++)
        for (int j = D->wnd[i].nph - 1; j >= 0; j--)
            if (D->wnd[i].ph[j].link == link) {
                free(D->wnd[i].ph[j].name); atts_free(&D->wnd[i].ph[j].opts);
                memmove(&D->wnd[i].ph[j], &D->wnd[i].ph[j + 1], sizeof(Phase) * (--D->wnd[i].nph - j));
                if (i == cur_w) cur_ph = -1;
            }
    while (l->no) remove_obj(l, l->objs[0].link);
    atts_free(&l->atts); free(l->objs); free(l->name);
    memmove(l, l + 1, sizeof(Layer) * (D->lay + --D->nl - l));
    for (int i = nsel - 1; i >= 0; i--) if (sel[i][0] == link) { sel[i][0] = sel[nsel - 1][0]; sel[i][1] = sel[--nsel][1]; }
    if (cur_lay == link) { cur_lay = 0; cur_obj = 0; cur_prim = -1; }
    return 1;
}

int CadCreateObjectW(const wch *name, const Vec *pos)
{
    NEED(L(), "layer", 0)
    Layer *l = L();
    cur_obj = lay_add_obj(l, next_obj_link(l), u8(name))->link;
    cur_prim = -1;
    return 1;
}
int CadCurObjNameW(const wch *name) { NEED(O(), "object", 0) setstr(&O()->name, u8(name)); return 1; }
int CadGetCurObjNameWF(wch *b, int max) { NEED(O(), "object", 0) return put16(b, max, O()->name); }

/* an object scan of one layer: each object whose name matches the wildcard becomes current in
 * turn, in the layer's order; scanE and the extent (mode, lo, hi) are not looked at */
static int oscan_lay, oscan_i;
static char *oscan_wild;
int CadObjectNext(void)
{
    CONV(0)
    Layer *l = dwg_layer(D, oscan_lay);
    for (; l && oscan_i < l->no; oscan_i++)
        if (wild(oscan_wild, l->objs[oscan_i].name)) {
            cur_lay = oscan_lay; cur_obj = l->objs[oscan_i++].link; cur_prim = O()->np - 1;
            return 1;
        }
    return 0;
}
int CadObjectScanLayerW(int llink, const wch *scanE, const wch *w, int mode, const Vec *lo, const Vec *hi)
{
    CONV(0)
    if (!dwg_layer(D, llink)) return fail(E_NOTFOUND, "CadObjectScanLayerW: no layer %d", llink);
    oscan_lay = llink; oscan_i = 0; setstr(&oscan_wild, u8(w));
    return CadObjectNext();
}

int CadCurObjMove(int copy, const Vec *from, const Vec *to, double scale, double rotation)
{
    NEED(O(), "object", 0)
    Obj *o = O();
    if (copy) {
        Obj *n = lay_add_obj(L(), next_obj_link(L()), O()->name);
        obj_copy(n, lay_obj(L(), cur_obj));
        cur_obj = n->link; o = n;
    }
    Vec f = world(*from), t = world(*to);
    for (int i = 0; i < o->np; i++)
        for (int k = 0; k < o->prims[i].n; k++) {
            Vec *p = &o->prims[i].p[k].p;
            Vec r = rot((Vec){ (p->x - f.x) * scale, (p->y - f.y) * scale, (p->z - f.z) * scale }, rotation);
            *p = (Vec){ t.x + r.x, t.y + r.y, t.z + r.z };
        }
    return 1;
}

static int add_point(Vec v, double bulge, int start, const char *fn)
{
    if (!conv || !D) return fail(E_NODOC, "%s: no conversation with the session", fn);
    Obj *o = O();
    if (!o) return fail(E_NODOC, "%s: no current object", fn);
    if (start) {
        o->prims = grow(o->prims, o->np, sizeof(Prim));
        o->prims[o->np] = (Prim){ xstrdup(set_ls), 0, NULL };
        cur_prim = o->np++;
    }
    Prim *p = P();
    if (!p) return fail(E_NODOC, "%s: no current primitive", fn);
    p->p = grow(p->p, p->n, sizeof(Pt));
    p->p[p->n++] = (Pt){ world(v), bulge };
    return 1;
}
int CadMoveTo(const Vec *v) { return add_point(*v, 0, 1, "CadMoveTo"); }
int CadLineTo(const Vec *v) { return add_point(*v, 0, 0, "CadLineTo"); }
int CadBulgeTo(double bulge, const Vec *v) { return add_point(*v, bulge, 0, "CadBulgeTo"); }

int CadGetCurPriNP(void) { NEED(P(), "primitive", -1) return P()->n; }
int CadGetCurPriPts(int n, Vec *pts)
{
    NEED(P(), "primitive", 0)
    if (n > P()->n) return fail(E_ARG, "CadGetCurPriPts: the primitive has %d points", P()->n);
    for (int i = 0; i < n; i++) pts[i] = local(P()->p[i].p);
    return 1;
}
int CadGetCurPri3DExtent(Vec *lo, Vec *hi)
{
    NEED(P() && P()->n, "primitive", 0)
    *lo = *hi = local(P()->p[0].p);
    for (int i = 1; i < P()->n; i++) {
        Vec v = local(P()->p[i].p);
        lo->x = fmin(lo->x, v.x); lo->y = fmin(lo->y, v.y); lo->z = fmin(lo->z, v.z);
        hi->x = fmax(hi->x, v.x); hi->y = fmax(hi->y, v.y); hi->z = fmax(hi->z, v.z);
    }
    return 1;
}

/* ---- attributes: L* mnemonics belong to the current layer, the others to the current object ---- */
static Atts *att_target(const char *m, const char *fn)
{
    if (!conv || !D) { fail(E_NODOC, "%s: no conversation with the session", fn); return NULL; }
    int lay = !strncasecmp(m, "L*", 2);
    if (lay ? !L() : !O()) { fail(E_NODOC, "%s: no current %s", fn, lay ? "layer" : "object"); return NULL; }
    return lay ? &L()->atts : &O()->atts;
}
int CadAttValW(const wch *mnem, const wch *val)
{
    char *m = u8(mnem);
    Atts *a = att_target(m, "CadAttValW");
    if (!a) return 0;
    att_set(a, m, u8(val));
    return 1;
}
int CadGetAttValWF(const wch *mnem, wch *b, int max)
{
    char *m = u8(mnem);
    Atts *a = att_target(m, "CadGetAttValWF");
    if (!a) return 0;
    const char *v = att_get(a, m);   /* a declared object mnemonic without a value reads as "" */
    if (!v && (!dwg_style(D, 3, m) || !strncasecmp(m, "L*", 2))) return fail(E_ATTNOTDEF, "CadGetAttValWF: attribute %s is not defined here", m);
    return put16(b, max, v ? v : "");
}
int CadGetMnemonicsWF(wch *b, int max)
{
    NEED(O(), "object", 0)
    char buf[8192] = "";
    for (int i = 0; i < O()->atts.n; i++) {
        if (i) strncat(buf, "\n", sizeof buf - strlen(buf) - 1);
        strncat(buf, O()->atts.a[i].key, sizeof buf - strlen(buf) - 1);
    }
    return put16(b, max, buf);
}

/* ---- phases ---- */
int CadCurPhaseNum(int num)
{
    NEED(W(), "window", 0)
    Wnd *w = W();
    for (int i = 0; i < w->nph; i++) if (w->ph[i].num == num) { cur_ph = i; return 1; }
    if (num >= 0) return fail(E_PHASE, "CadCurPhaseNum: no phase %d", num);
    int l = cur_lay, o = cur_obj, p = cur_prim;   /* below 0: the window's own phases, always there */
    add_phase(0, 0, "")->num = num;
    cur_lay = l; cur_obj = o; cur_prim = p;
    return 1;
}
static const char *states[] = { "", "editable", "hittable", "hidden", "invisible" };
int CadCurPhaseStatus(int s) { NEED(PH(), "phase", 0) PH()->status = s; return 1; }
int CadCurPhaseW(const wch *opt, const wch *val)
{
    NEED(PH(), "phase", 0)
    char *o = u8(opt), *v = u8(val);
    if (!strcasecmp(o, "state")) {
        for (int i = 1; i < 5; i++) if (!strcasecmp(v, states[i]) || (i == 2 && !strcasecmp(v, "background"))) PH()->status = i;
    } else if (!strcasecmp(o, "label")) setstr(&PH()->name, v);
    else if (!strcasecmp(o, "colour")) PH()->colour = atoi(v);
    else att_set(&PH()->opts, o, v);
    return 1;
}
static int phase_opt(wch *b, int max, const char *key, const char *fn)
{
    if (!conv || !PH()) return fail(E_NODOC, "%s: no current phase", fn);
    const char *v = att_get(&PH()->opts, key);
    return put16(b, max, v ? v : "");
}
int CadGetCurPhaseNameWF(wch *b, int max) { NEED(PH(), "phase", 0) return put16(b, max, PH()->name); }
int CadGetCurPhaseLStyleWF(wch *b, int max) { return phase_opt(b, max, "lstyle", __func__); }
int CadGetCurPhaseCStyleWF(wch *b, int max) { return phase_opt(b, max, "cstyle", __func__); }
int CadGetCurPhaseIncWF(wch *b, int max)   /* one wildcard a line, CR LF between lines */
{
    if (!conv || !PH()) return fail(E_NODOC, "%s: no current phase", __func__);
    const char *v = att_get(&PH()->opts, "inc");
    char buf[8192], *o = buf;
    for (; v && *v && o < buf + sizeof buf - 3; v++) { if (*v == '\n') *o++ = '\r'; *o++ = *v; }
    *o = 0;
    return put16(b, max, buf);
}
int CadGetCurPhaseColour(void) { NEED(PH(), "phase", -1) return PH()->colour; }
int CadGetCurPhaseLink(void) { NEED(PH(), "phase", -1) return PH()->link; }
int CadGetCurPhaseStatus(void) { NEED(PH(), "phase", 0) return PH()->status; }

/* ---- windows ---- */
int CadCreateWnd(void)
{
    CONV(0)
    Wnd w = { .dim = 2, .dp = 2, .scale = 1, .name = xstrdup(""), .units = xstrdup("mm") };
    add_window(&w);
    set_window(D->nw - 1);
    return 1;
}

int CadOpenWndW(const wch *file, int readOnly)
{
    CONV(0)
    char *path = u8(file);
    Drawing *f = dwg_load(path);
    if (!f || !f->nw) { if (f) dwg_free(f); return fail(E_NOTFOUND, "CadOpenWndW: no window in %s", path); }
    int first = D->nw;
    for (int i = 0; i < f->ns; i++) if (!dwg_style(D, f->st[i].kind, f->st[i].name)) dwg_add_style(D, f->st[i].kind, f->st[i].name, f->st[i].xml);
    for (int i = 0; i < f->nl; i++)
        if (!dwg_layer(D, f->lay[i].link)) {
            D->lay = grow(D->lay, D->nl, sizeof(Layer));
            D->lay[D->nl++] = f->lay[i];
            f->lay[i] = (Layer){ 0 };
        }
    for (int i = 0; i < f->nw; i++) {
        for (int j = 0; j < f->wnd[i].nph; j++)
            if (f->wnd[i].ph[j].link > 0 && !dwg_layer(D, f->wnd[i].ph[j].link)) load_project_layer(f->wnd[i].ph[j].link);
        add_window(&f->wnd[i]);
    }
    f->nw = 0;
    dwg_free(f);
    set_window(first);
    return 1;
}

int CadCloseWindow(int save)
{
    NEED(W(), "window", 0)
    Wnd *w = W();
    for (int j = 0; j < w->nph; j++) { free(w->ph[j].name); atts_free(&w->ph[j].opts); }
    free(w->ph); free(w->name); free(w->units);
    memmove(w, w + 1, sizeof(Wnd) * (--D->nw - cur_w));
    set_window(D->nw - 1);
    return 1;
}
int CadSetWndNameW(const wch *name) { NEED(W(), "window", 0) setstr(&W()->name, u8(name)); return 1; }
int CadGetSetWndNameWF(wch *b, int max) { NEED(W(), "window", 0) return put16(b, max, W()->name); }
int CadGetSetWndHandle(void) { NEED(W(), "window", 0) return W()->handle; }
int CadGetSetWndDimension(void) { NEED(W(), "window", -1) return W()->dim; }
int CadWindowArrange(int how) { CONV(0) return 1; }

int CadZoomExtents(void)
{
    NEED(W(), "window", 0)
    double e[4] = { INFINITY, -INFINITY, -INFINITY, INFINITY };   /* left top right bottom */
    for (int i = 0; i < D->nl; i++)
        for (int j = 0; layer_shown(D->lay[i].link) && j < D->lay[i].no; j++)
            for (int k = 0; k < D->lay[i].objs[j].np; k++)
                for (int m = 0; m < D->lay[i].objs[j].prims[k].n; m++) {
                    Vec v = D->lay[i].objs[j].prims[k].p[m].p;
                    e[0] = fmin(e[0], v.x); e[1] = fmax(e[1], v.y); e[2] = fmax(e[2], v.x); e[3] = fmin(e[3], v.y);
                }
    if (e[0] <= e[2]) memcpy(W()->zoom, e, sizeof e);
    return 1;
}
int CadGetZoomArea(double *l, double *t, double *r, double *b)
{
    NEED(W(), "window", 0)
    *l = W()->zoom[0]; *t = W()->zoom[1]; *r = W()->zoom[2]; *b = W()->zoom[3];
    return 1;
}
int CadExportViewW(const wch *file, const wch *options)
{
    NEED(W(), "window", 0)
    char *path = u8(file);
    return dwg_save(D, path, cur_w + 1) ? 1 : fail(E_NOTFOUND, "CadExportViewW: can't write %s", path);
}

/* the eye above the middle of the zoom area, looking down at it */
int CadGetCurProjectionLOS(Vec *eye, Vec *look)
{
    NEED(W(), "window", 0)
    double *z = W()->zoom;
    *look = local((Vec){ (z[0] + z[2]) / 2, (z[1] + z[3]) / 2, 0 });
    *eye = local((Vec){ (z[0] + z[2]) / 2, (z[1] + z[3]) / 2, fmax(z[2] - z[0], z[1] - z[3]) });
    return 1;
}

/* ---- axes and units ---- */
int CadSetAxesOrg(const Vec *v) { NEED(W(), "window", 0) W()->org = *v; return 1; }
int CadSetAxesAngle(const Vec *v) { NEED(W(), "window", 0) W()->ang = *v; return 1; }
int CadSetAxesScale(double s) { NEED(W(), "window", 0) W()->scale = s; return 1; }
int CadGetSetAxesScale(double *s) { NEED(W(), "window", 0) *s = W()->scale; return 1; }
int CadConvSetToNorm(Vec *v) { NEED(W(), "window", 0) *v = world(*v); return 1; }
int CadSetUnitsW(const wch *units, int dp) { NEED(W(), "window", 0) setstr(&W()->units, u8(units)); W()->dp = dp; return 1; }
int CadGetSetUnitsWF(wch *b, int max) { NEED(W(), "window", -1) put16(b, max, W()->units); return W()->dp; }
int CadGetSetDataWF(wch *b, int max) { CONV(0) return put16(b, max, getenv("CADSTUB_PROJECT")); }

/* ---- styles ---- */
int CadSetLineStyleW(const wch *s) { CONV(0) setstr(&set_ls, u8(s)); return 1; }
int CadSetCharStyleW(const wch *s) { CONV(0) setstr(&set_cs, u8(s)); return 1; }
int CadGetSetLineStyleWF(wch *b, int max) { CONV(0) return put16(b, max, set_ls); }
int CadGetSetCharStyleWF(wch *b, int max) { CONV(0) return put16(b, max, set_cs); }

int CadStyleScanNextWF(int kind, wch *b, int max)
{
    CONV(0)
    for (int i = scan[kind & 3]; i < D->ns; i++)
        if (D->st[i].kind == kind) { scan[kind & 3] = i + 1; return put16(b, max, D->st[i].name); }
    scan[kind & 3] = D->ns;
    put16(b, max, "");
    return 0;
}
int CadStyleScanWF(int kind, wch *b, int max) { scan[kind & 3] = 0; return CadStyleScanNextWF(kind, b, max); }

static int style_xml(int kind, const wch *name, wch *b, int max, const char *fn)
{
    if (!conv || !D) return fail(E_NODOC, "%s: no conversation with the session", fn);
    char *n = u8(name), xml[600];
    StyleDef *s = dwg_style(D, kind, n);
    if (!s) return fail(E_NOTFOUND, "%s: no style %s", fn, n);
    snprintf(xml, sizeof xml, "<%s Name='%s'/>", kind == 1 ? "Linestyle" : "Charstyle", s->name);
    return put16(b, max, s->xml ? s->xml : xml);
}
int CadGetXMLLinestyleWF(wch *b, int max, const wch *name) { return style_xml(1, name, b, max, __func__); }
int CadGetXMLCharstyleWF(wch *b, int max, const wch *name) { return style_xml(2, name, b, max, __func__); }
int CadGetXMLAttrstyleWF(wch *b, int max, const wch *name) { return style_xml(3, name, b, max, __func__); }
int CadGetXMLDoctypeWF(wch *b, int max, const wch *element)
{
    CONV(0)
    char buf[512];
    snprintf(buf, sizeof buf, "<?xml version='1.0'?>\n<!DOCTYPE %s>\n", u8(element));
    return put16(b, max, buf);
}
int CadSetXMLAttrstyleW(const wch *defn)
{
    CONV(0)
    char *x = u8(defn), name[512] = "";
    while (*x && !(x[0] == '<' && ((x[1] | 32) >= 'a' && (x[1] | 32) <= 'z'))) x++;
    char *p = strstr(x, "Name=");
    if (p && (p[5] == '\'' || p[5] == '"')) snprintf(name, sizeof name, "%.*s", (int)strcspn(p + 6, "'\""), p + 6);
    if (!*name) return fail(E_ARG, "CadSetXMLAttrstyleW: no Name in the definition");
    dwg_add_style(D, 3, name, x);
    return 1;
}
int CadGetXMLCurProjectionWF(wch *b, int max)
{
    NEED(W(), "window", 0)
    Wnd *w = W();
    char buf[1024];
    snprintf(buf, sizeof buf, "<Projection Window='%s'>\n<Origin X='%g' Y='%g' Z='%g'/>\n"
             "<Angles X='%g' Y='%g' Z='%g'/>\n<Scale Value='%g'/>\n<Zoom Left='%g' Top='%g' Right='%g' Bottom='%g'/>\n</Projection>",
             w->name, w->org.x, w->org.y, w->org.z, w->ang.x, w->ang.y, w->ang.z, w->scale, w->zoom[0], w->zoom[1], w->zoom[2], w->zoom[3]);
    return put16(b, max, buf);
}

/* ---- selection ---- */
/* a change of selection mode deselects all */
int CadSelectObject(void) { CONV(0) if (sel_mode != 1) nsel = 0; sel_mode = 1; return 1; }
int CadSelectPrim(void) { CONV(0) if (sel_mode != 0) nsel = 0; sel_mode = 0; return 1; }
int CadGetSelectMode(void) { CONV(-1) return sel_mode; }
int CadDeselectAll(void) { CONV(0) nsel = 0; return 1; }
int CadSelectAdd(void)
{
    NEED(O(), "object", 0)
    for (int i = 0; i < nsel; i++) if (sel[i][0] == cur_lay && sel[i][1] == cur_obj) return 1;
    if (nsel < 256) { sel[nsel][0] = cur_lay; sel[nsel++][1] = cur_obj; }
    return 1;
}
static void remove_obj(Layer *l, int link)
{
    Obj *o = lay_obj(l, link);
    for (int k = 0; k < o->np; k++) { free(o->prims[k].style); free(o->prims[k].p); }
    free(o->prims); free(o->name); atts_free(&o->atts);
    memmove(o, o + 1, sizeof(Obj) * (l->objs + --l->no - o));
}
int CadDeleteSelection(void)
{
    CONV(0)
    for (int i = 0; i < nsel; i++) {
        Layer *l = dwg_layer(D, sel[i][0]);
        if (lay_obj(l, sel[i][1])) remove_obj(l, sel[i][1]);
        if (sel[i][0] == cur_lay && sel[i][1] == cur_obj) { cur_obj = 0; cur_prim = -1; }
    }
    nsel = 0;
    return 1;
}
int CadSelectionGet(int copy)
{
    NEED(L(), "layer", 0)
    for (int i = 0; i < nsel; i++) {
        Layer *from = dwg_layer(D, sel[i][0]);
        if (!lay_obj(from, sel[i][1]) || (from == L() && !copy)) continue;
        Obj *n = lay_add_obj(L(), next_obj_link(L()), lay_obj(from, sel[i][1])->name);
        from = dwg_layer(D, sel[i][0]);
        obj_copy(n, lay_obj(from, sel[i][1]));
        if (!copy) remove_obj(from, sel[i][1]);
        sel[i][0] = cur_lay; sel[i][1] = n->link;
    }
    return 1;
}
int CadGetObjSelections(int n, int *pairs)
{
    CONV(0)
    if (n > nsel) return fail(E_ARG, "CadGetObjSelections: %d objects are selected", nsel);
    for (int i = 0; i < n; i++) { pairs[2 * i] = sel[i][0]; pairs[2 * i + 1] = sel[i][1]; }
    return 1;
}
int CadExtSplatObjectW(const wch *file, int llink, int olink)
{
    NEED(L(), "layer", 0)
    char *path = u8(file);
    Drawing *f = dwg_load(path);
    Obj *src = f ? lay_obj(dwg_layer(f, llink), olink) : NULL;
    if (!src) { if (f) dwg_free(f); return fail(E_NOTFOUND, "CadExtSplatObjectW: no object %d/%d in %s", llink, olink, path); }
    for (int i = 0; i < f->ns; i++) if (!dwg_style(D, f->st[i].kind, f->st[i].name)) dwg_add_style(D, f->st[i].kind, f->st[i].name, f->st[i].xml);
    Obj *n = lay_add_obj(L(), next_obj_link(L()), src->name);
    obj_copy(n, src);
    dwg_free(f);
    nsel = 1; sel[0][0] = cur_lay; sel[0][1] = n->link;
    return 1;
}

/* ---- toolbar, undo, echo ---- */
static const wch *u16(const char *s)
{
    static wch buf[64];
    put16(buf, 64, s);
    return buf;
}
static TBItem *tbar(const wch *tb, const wch *tag)
{
    char *t = u8(tb), *g = u8(tag);
    for (int i = 0; i < D->nt; i++) if (!strcmp(D->tb[i].tb, t) && !strcmp(D->tb[i].tag, g)) return &D->tb[i];
    D->tb = grow(D->tb, D->nt, sizeof(TBItem));
    D->tb[D->nt] = (TBItem){ xstrdup(t), xstrdup(g), xstrdup(""), 1, -1 };
    return &D->tb[D->nt++];
}
int CadTBarCustomCreateW(const wch *tb, int dock, const wch *beside, int x, int y) { CONV(0) tbar(tb, u16("(toolbar)")); return 1; }
int CadTBarVisibleW(const wch *tb, int visible) { CONV(0) tbar(tb, u16("(toolbar)"))->enabled = visible; return 1; }
int CadTBarInsertControlW(const wch *tb, int before, const wch *tag, int type, int w, int h, const wch *contents,
                          int zero, int event, const wch *tip, int data)
{
    CONV(0)
    setstr(&tbar(tb, tag)->text, u8(contents));
    return 1;
}
int CadTBarEnableItemW(const wch *tb, const wch *tag, int en) { CONV(0) tbar(tb, tag)->enabled = en; return 1; }
int CadTBarSetItemTextW(const wch *tb, const wch *tag, const wch *text) { CONV(0) setstr(&tbar(tb, tag)->text, u8(text)); return 1; }
int CadTBarSetListCurSelW(const wch *tb, const wch *tag, int s) { CONV(0) tbar(tb, tag)->cursel = s; return 1; }
int CadTBarGetListCountW(int *count, const wch *tb, const wch *tag)
{
    CONV(0)
    const char *t = tbar(tb, tag)->text;
    *count = 0;
    for (const char *p = t; *p; p += strcspn(p, "\n"), p += *p != 0)
        if (*p != '\n') (*count)++;
    return 1;
}
int CadUndoDisable(void) { CONV(0) return 1; }
int CadUndoEnable(void) { CONV(0) return 1; }
int CadUndoSetMarker(void) { CONV(0) return 1; }
int CadEchoW(const wch *s) { CONV(0) fprintf(stderr, "[cad] %s\n", u8(s)); return 1; }

/* ---- GetArg: the next line of $CADSTUB_PICKS ("point X Y [Z]", "quit", "escape", "data",
 * "error"); a point also makes the nearest primitive of the shown layers current ---- */
static double seg_dist(Vec p, Vec a, Vec b)
{
    double dx = b.x - a.x, dy = b.y - a.y, l = dx * dx + dy * dy;
    double t = l > 0 ? fmax(0, fmin(1, ((p.x - a.x) * dx + (p.y - a.y) * dy) / l)) : 0;
    return hypot(p.x - a.x - t * dx, p.y - a.y - t * dy);
}
int CadGetArgWF(Vec *pos, wch *snap, int max, const wch *prompt, int snapType)
{
    CONV(0)
    static const char *codes[] = { "", "point", "quit", "escape", "data", "error" };
    const char *path = getenv("CADSTUB_PICKS");
    char line[512], word[32] = "quit";
    Vec v = { 0, 0, 0 };
    static char *picks_path;
    if (path && (!picks_path || strcmp(path, picks_path))) {   /* another picks file: read from its start */
        if (picks) fclose(picks);
        picks = xfopen(path, "r");
        setstr(&picks_path, path);
    }
    if (picks) clearerr(picks);   /* lines added to the file since are read too */
    while (picks && fgets(line, sizeof line, picks))
        if (sscanf(line, "%31s %lf %lf %lf", word, &v.x, &v.y, &v.z) >= 1 && word[0] != '#') break;
        else strcpy(word, "quit");
    int code = 2;
    for (int i = 1; i < 6; i++) if (!strcasecmp(word, codes[i])) code = i;
    fprintf(stderr, "[cad] %s -> %s\n", u8(prompt), codes[code]);
    put16(snap, max, "");
    *pos = local(v);
    double best = INFINITY;
    for (int i = 0; code == 1 && i < D->nl; i++)
        for (int j = 0; layer_shown(D->lay[i].link) && j < D->lay[i].no; j++)
            for (int k = 0; k < D->lay[i].objs[j].np; k++) {
                Prim *p = &D->lay[i].objs[j].prims[k];
                for (int m = 0; m < p->n; m++) {
                    double d = seg_dist(v, p->p[m].p, p->p[m + 1 < p->n ? m + 1 : m].p);
                    if (d < best) { best = d; cur_lay = D->lay[i].link; cur_obj = D->lay[i].objs[j].link; cur_prim = k; }
                }
            }
    return code;
}
