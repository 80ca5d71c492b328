/* Stand-in for the CAD program behind mgdslink11.dll / mgdsfiler11.dll: drawing model, plain text
 * format reader/writer, strings and the error record shared by the link and filer stand-ins. */
#include "model.h"
#include <ctype.h>
#include <dirent.h>
#include <stdarg.h>
#include <stdlib.h>
#include <string.h>

char err_text[1024];
int err_n, err_list[64];

int fail(int code, const char *fmt, ...)
{
    va_list ap;
    va_start(ap, fmt);
    vsnprintf(err_text, sizeof err_text, fmt, ap);
    va_end(ap);
    if (err_n < 32) { err_list[2 * err_n] = 0; err_list[2 * err_n + 1] = code; err_n++; }
    return 0;
}

void clear_errors(void) { err_text[0] = 0; err_n = 0; }

char *xstrdup(const char *s) { return strdup(s ? s : ""); }
void setstr(char **dst, const char *s) { char *n = xstrdup(s); free(*dst); *dst = n; }
void *grow(void *p, int n, int size) { return realloc(p, (size_t)(n + 1) * size); }

char *u8(const wch *s)
{
    static char *slot[8];
    static int next;
    size_t n = 0, o = 0;
    while (s && s[n]) n++;
    char *r = malloc(n * 3 + 1);
    for (size_t i = 0; i < n; i++) {
        uint32_t c = s[i];
        if (c >= 0xD800 && c < 0xDC00 && i + 1 < n) c = 0x10000 + ((c - 0xD800) << 10) + (s[++i] - 0xDC00);
        if (c < 0x80) r[o++] = c;
        else if (c < 0x800) { r[o++] = 0xC0 | c >> 6; r[o++] = 0x80 | (c & 63); }
        else if (c < 0x10000) { r[o++] = 0xE0 | c >> 12; r[o++] = 0x80 | (c >> 6 & 63); r[o++] = 0x80 | (c & 63); }
        else { r[o++] = 0xF0 | c >> 18; r[o++] = 0x80 | (c >> 12 & 63); r[o++] = 0x80 | (c >> 6 & 63); r[o++] = 0x80 | (c & 63); }
    }
    r[o] = 0;
    free(slot[next]);
    slot[next] = r;
    next = (next + 1) % 8;
    return r;
}

int put16(wch *buf, int max, const char *s)
{
    const unsigned char *p = (const unsigned char *)(s ? s : "");
    int o = 0;
    while (*p && o < max - 1) {
        uint32_t c = *p++;
        if (c >= 0xF0) { c = (c & 7) << 18 | (p[0] & 63) << 12 | (p[1] & 63) << 6 | (p[2] & 63); p += 3; }
        else if (c >= 0xE0) { c = (c & 15) << 12 | (p[0] & 63) << 6 | (p[1] & 63); p += 2; }
        else if (c >= 0xC0) { c = (c & 31) << 6 | (p[0] & 63); p += 1; }
        if (c >= 0x10000) {
            if (o + 2 > max - 1) break;
            c -= 0x10000; buf[o++] = 0xD800 + (c >> 10); buf[o++] = 0xDC00 + (c & 1023);
        } else buf[o++] = c;
    }
    if (max > 0) buf[o] = 0;
    return 1;
}

int wild(const char *pat, const char *s)
{
    if (!pat || !*pat) return 1;
    if (*pat == '*') return wild(pat + 1, s) || (*s && wild(pat, s + 1));
    if (!*s) return 0;
    return (*pat == '?' || tolower((unsigned char)*pat) == tolower((unsigned char)*s)) && wild(pat + 1, s + 1);
}

const char *att_get(Atts *a, const char *key)
{
    for (int i = 0; i < a->n; i++) if (!strcasecmp(a->a[i].key, key)) return a->a[i].val;
    return NULL;
}

void att_set(Atts *a, const char *key, const char *val)
{
    for (int i = 0; i < a->n; i++) if (!strcasecmp(a->a[i].key, key)) { setstr(&a->a[i].val, val); return; }
    a->a = grow(a->a, a->n, sizeof(Att));
    a->a[a->n].key = xstrdup(key);
    a->a[a->n++].val = xstrdup(val);
}

FILE *xfopen(const char *path, const char *mode)
{
    char p[4096], q[4352];
    snprintf(p, sizeof p, "%s", path);
    for (char *c = p; *c; c++) if (*c == '\\') *c = '/';
    FILE *f = fopen(p, mode);
    if (f || *mode != 'r') return f;
    char *slash = strrchr(p, '/'), *base = slash ? slash + 1 : p;
    const char *dir = !slash ? "." : slash == p ? "" : p;
    if (slash) *slash = 0;
    DIR *d = opendir(*dir ? dir : "/");
    struct dirent *e;
    while (d && !f && (e = readdir(d)))
        if (!strcasecmp(e->d_name, base)) {
            snprintf(q, sizeof q, "%s/%s", dir, e->d_name);
            f = fopen(q, mode);
        }
    if (d) closedir(d);
    return f;
}

Layer *dwg_layer(Drawing *d, int link)
{
    for (int i = 0; i < d->nl; i++) if (d->lay[i].link == link) return &d->lay[i];
    return NULL;
}

Layer *dwg_add_layer(Drawing *d, int link, const char *name)
{
    d->lay = grow(d->lay, d->nl, sizeof(Layer));
    Layer *l = &d->lay[d->nl++];
    memset(l, 0, sizeof *l);
    l->link = link;
    l->name = xstrdup(name);
    return l;
}

Obj *lay_obj(Layer *l, int link)
{
    for (int i = 0; l && i < l->no; i++) if (l->objs[i].link == link) return &l->objs[i];
    return NULL;
}

Obj *lay_add_obj(Layer *l, int link, const char *name)
{
    l->objs = grow(l->objs, l->no, sizeof(Obj));
    Obj *o = &l->objs[l->no++];
    memset(o, 0, sizeof *o);
    o->link = link;
    o->name = xstrdup(name);
    return o;
}

void obj_copy(Obj *dst, const Obj *src)
{
    for (int i = 0; i < src->atts.n; i++) att_set(&dst->atts, src->atts.a[i].key, src->atts.a[i].val);
    for (int i = 0; i < src->np; i++) {
        dst->prims = grow(dst->prims, dst->np, sizeof(Prim));
        Prim *p = &dst->prims[dst->np++];
        p->style = xstrdup(src->prims[i].style);
        p->n = src->prims[i].n;
        p->p = malloc(sizeof(Pt) * (p->n + 1));
        memcpy(p->p, src->prims[i].p, sizeof(Pt) * p->n);
    }
}

StyleDef *dwg_style(Drawing *d, int kind, const char *name)
{
    for (int i = 0; i < d->ns; i++) if (d->st[i].kind == kind && !strcasecmp(d->st[i].name, name)) return &d->st[i];
    return NULL;
}

void dwg_add_style(Drawing *d, int kind, const char *name, const char *xml)
{
    StyleDef *s = dwg_style(d, kind, name);
    if (!s) {
        d->st = grow(d->st, d->ns, sizeof(StyleDef));
        s = &d->st[d->ns++];
        s->kind = kind; s->name = xstrdup(name); s->xml = NULL;
    }
    setstr(&s->xml, xml);
}

/* text fields: \n is a line break, \\ a backslash */
static char *unesc(const char *s)
{
    char *r = malloc(strlen(s) + 1), *o = r;
    for (; *s; s++) *o++ = (*s == '\\' && (s[1] == 'n' || s[1] == '\\')) ? (*++s == 'n' ? '\n' : '\\') : *s;
    *o = 0;
    return r;
}

static void esc(FILE *f, const char *s)
{
    for (; s && *s; s++)
        if (*s == '\n') fputs("\\n", f); else if (*s == '\\') fputs("\\\\", f); else if (*s != '\r') fputc(*s, f);
    fputc('\n', f);
}

/* splits n words off line; returns the rest (the last field) */
static char *words(char *line, char **w, int n)
{
    for (int i = 0; i < n; i++) {
        while (*line == ' ' || *line == '\t') line++;
        w[i] = line;
        while (*line && *line != ' ' && *line != '\t') line++;
        if (*line) *line++ = 0;
    }
    while (*line == ' ' || *line == '\t') line++;
    return line;
}

static const char *attr_name(const char *xml, char *out, int max)
{
    const char *p = strstr(xml, "Name=");
    out[0] = 0;
    if (p && (p[5] == '\'' || p[5] == '"')) {
        const char *e = strchr(p + 6, p[5]);
        snprintf(out, max, "%.*s", e ? (int)(e - p - 6) : 0, p + 6);
    }
    return out;
}

int dwg_read(Drawing *d, const char *path)
{
    FILE *f = xfopen(path, "r");
    if (!f) return 0;
    char buf[65536], *w[8], name[512];
    Layer *lay = NULL; Obj *obj = NULL; Prim *prim = NULL; Wnd *wnd = NULL; Phase *ph = NULL;
    int lay_i = -1, wnd_i = -1;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        char *rest, *t;
        rest = words(buf, w, 1);
        if (!*w[0] || *w[0] == '#') continue;
        if (lay_i >= 0) lay = &d->lay[lay_i];
        if (wnd_i >= 0) wnd = &d->wnd[wnd_i];
        if (!strcmp(w[0], "lstyle")) dwg_add_style(d, 1, rest, NULL);
        else if (!strcmp(w[0], "cstyle")) dwg_add_style(d, 2, rest, NULL);
        else if (!strcmp(w[0], "astyle")) { t = unesc(rest); dwg_add_style(d, 3, attr_name(t, name, sizeof name), t); free(t); }
        else if (!strcmp(w[0], "tbar")) {
            t = words(rest, w + 1, 4);
            d->tb = grow(d->tb, d->nt, sizeof(TBItem));
            TBItem *b = &d->tb[d->nt++];
            b->tb = xstrdup(w[1]); b->tag = xstrdup(w[2]); b->enabled = atoi(w[3]); b->cursel = atoi(w[4]); b->text = unesc(t);
        } else if (!strcmp(w[0], "alias")) {
            t = words(rest, w + 1, 3);
            d->al = grow(d->al, d->na, sizeof(Alias));
            Alias *a = &d->al[d->na++];
            a->kind = !strcmp(w[1], "window") ? 1 : atoi(w[1]); a->expandable = atoi(w[2]);
            a->name = xstrdup(w[3]); a->path = xstrdup(t);
        } else if (!strcmp(w[0], "window")) {
            t = words(rest, w + 1, 1);
            d->wnd = grow(d->wnd, d->nw, sizeof(Wnd));
            wnd_i = d->nw;
            wnd = &d->wnd[d->nw++];
            memset(wnd, 0, sizeof *wnd);
            wnd->dim = atoi(w[1]); wnd->name = xstrdup(t); wnd->units = xstrdup("mm"); wnd->dp = 2; wnd->scale = 1;
            ph = NULL;
        } else if (wnd && !strcmp(w[0], "units")) {
            t = words(rest, w + 1, 1); wnd->dp = atoi(w[1]); setstr(&wnd->units, t);
        } else if (wnd && !strcmp(w[0], "axes"))
            sscanf(rest, "%lf %lf %lf %lf %lf %lf %lf", &wnd->org.x, &wnd->org.y, &wnd->org.z,
                   &wnd->ang.x, &wnd->ang.y, &wnd->ang.z, &wnd->scale);
        else if (wnd && !strcmp(w[0], "zoom"))
            sscanf(rest, "%lf %lf %lf %lf", &wnd->zoom[0], &wnd->zoom[1], &wnd->zoom[2], &wnd->zoom[3]);
        else if (wnd && !strcmp(w[0], "phase")) {
            t = words(rest, w + 1, 4);
            wnd->ph = grow(wnd->ph, wnd->nph, sizeof(Phase));
            ph = &wnd->ph[wnd->nph++];
            memset(ph, 0, sizeof *ph);
            ph->num = atoi(w[1]); ph->link = atoi(w[2]); ph->status = atoi(w[3]); ph->colour = atoi(w[4]);
            ph->name = unesc(t);
        } else if (wnd && ph && !strcmp(w[0], "phaseopt")) {
            t = words(rest, w + 1, 1); char *v = unesc(t); att_set(&ph->opts, w[1], v); free(v);
        } else if (!strcmp(w[0], "layer")) {
            t = words(rest, w + 1, 1);
            lay = dwg_layer(d, atoi(w[1]));
            if (!lay) lay = dwg_add_layer(d, atoi(w[1]), t);
            lay_i = lay - d->lay;
            obj = NULL; prim = NULL;
        } else if (!strcmp(w[0], "att") && (obj || lay)) {
            t = words(rest, w + 1, 1); char *v = unesc(t); att_set(obj ? &obj->atts : &lay->atts, w[1], v); free(v);
        } else if (lay && !strcmp(w[0], "object")) {
            t = words(rest, w + 1, 1); obj = lay_add_obj(lay, atoi(w[1]), t); prim = NULL;
        } else if (obj && !strcmp(w[0], "prim")) {
            obj->prims = grow(obj->prims, obj->np, sizeof(Prim));
            prim = &obj->prims[obj->np++];
            prim->style = xstrdup(rest); prim->n = 0; prim->p = NULL;
        } else if (prim && !strcmp(w[0], "pt")) {
            prim->p = grow(prim->p, prim->n, sizeof(Pt));
            Pt *p = &prim->p[prim->n++];
            p->bulge = 0;
            sscanf(rest, "%lf %lf %lf %lf", &p->p.x, &p->p.y, &p->p.z, &p->bulge);
        }
    }
    fclose(f);
    return 1;
}

Drawing *dwg_load(const char *path)
{
    Drawing *d = calloc(1, sizeof *d);
    d->path = xstrdup(path);
    if (!dwg_read(d, path)) { dwg_free(d); return NULL; }
    return d;
}

static void save_layer(FILE *f, Layer *l)
{
    fprintf(f, "layer %d ", l->link); esc(f, l->name);
    for (int i = 0; i < l->atts.n; i++) { fprintf(f, "att %s ", l->atts.a[i].key); esc(f, l->atts.a[i].val); }
    for (int i = 0; i < l->no; i++) {
        Obj *o = &l->objs[i];
        fprintf(f, "object %d ", o->link); esc(f, o->name);
        for (int j = 0; j < o->atts.n; j++) { fprintf(f, "att %s ", o->atts.a[j].key); esc(f, o->atts.a[j].val); }
        for (int j = 0; j < o->np; j++) {
            fprintf(f, "prim %s\n", o->prims[j].style);
            for (int k = 0; k < o->prims[j].n; k++) {
                Pt *p = &o->prims[j].p[k];
                fprintf(f, p->bulge ? "pt %.17g %.17g %.17g %.17g\n" : "pt %.17g %.17g %.17g\n", p->p.x, p->p.y, p->p.z, p->bulge);
            }
        }
    }
}

/* onlyWnd > 0: that window (1-based) and the layers its phases show */
int dwg_save(Drawing *d, const char *path, int onlyWnd)
{
    FILE *f = xfopen(path, "w");
    if (!f) return 0;
    for (int i = 0; i < d->ns; i++)
        if (d->st[i].kind == 3) { fputs("astyle ", f); esc(f, d->st[i].xml); }
        else fprintf(f, "%s %s\n", d->st[i].kind == 1 ? "lstyle" : "cstyle", d->st[i].name);
    for (int i = 0; !onlyWnd && i < d->na; i++)
        fprintf(f, "alias %d %d %s %s\n", d->al[i].kind, d->al[i].expandable, d->al[i].name, d->al[i].path);
    for (int i = 0; !onlyWnd && i < d->nt; i++) {
        fprintf(f, "tbar %s %s %d %d ", d->tb[i].tb, d->tb[i].tag, d->tb[i].enabled, d->tb[i].cursel);
        esc(f, d->tb[i].text);
    }
    for (int i = 0; i < d->nw; i++) {
        Wnd *w = &d->wnd[i];
        if (onlyWnd && i != onlyWnd - 1) continue;
        fprintf(f, "window %d %s\nunits %d %s\naxes %g %g %g %g %g %g %g\nzoom %g %g %g %g\n", w->dim, w->name,
                w->dp, w->units, w->org.x, w->org.y, w->org.z, w->ang.x, w->ang.y, w->ang.z, w->scale,
                w->zoom[0], w->zoom[1], w->zoom[2], w->zoom[3]);
        for (int j = 0; j < w->nph; j++) {
            Phase *p = &w->ph[j];
            fprintf(f, "phase %d %d %d %d ", p->num, p->link, p->status, p->colour); esc(f, p->name);
            for (int k = 0; k < p->opts.n; k++) { fprintf(f, "phaseopt %s ", p->opts.a[k].key); esc(f, p->opts.a[k].val); }
        }
    }
    for (int i = 0; i < d->nl; i++) {
        int shown = !onlyWnd;
        for (int j = 0; onlyWnd && j < d->wnd[onlyWnd - 1].nph; j++)
            if (d->wnd[onlyWnd - 1].ph[j].link == d->lay[i].link && d->wnd[onlyWnd - 1].ph[j].status != 4) shown = 1;
        if (shown && !(d->lay[i].temp && !onlyWnd)) save_layer(f, &d->lay[i]);
    }
    fclose(f);
    return 1;
}

void atts_free(Atts *a)
{
    for (int i = 0; i < a->n; i++) { free(a->a[i].key); free(a->a[i].val); }
    free(a->a);
}

void dwg_free(Drawing *d)
{
    for (int i = 0; i < d->nl; i++) {
        Layer *l = &d->lay[i];
        for (int j = 0; j < l->no; j++) {
            for (int k = 0; k < l->objs[j].np; k++) { free(l->objs[j].prims[k].style); free(l->objs[j].prims[k].p); }
            free(l->objs[j].prims); free(l->objs[j].name); atts_free(&l->objs[j].atts);
        }
        free(l->objs); free(l->name); atts_free(&l->atts);
    }
    for (int i = 0; i < d->nw; i++) {
        for (int j = 0; j < d->wnd[i].nph; j++) { free(d->wnd[i].ph[j].name); atts_free(&d->wnd[i].ph[j].opts); }
        free(d->wnd[i].ph); free(d->wnd[i].name); free(d->wnd[i].units);
    }
    for (int i = 0; i < d->ns; i++) { free(d->st[i].name); free(d->st[i].xml); }
    for (int i = 0; i < d->nt; i++) { free(d->tb[i].tb); free(d->tb[i].tag); free(d->tb[i].text); }
    for (int i = 0; i < d->na; i++) { free(d->al[i].name); free(d->al[i].path); }
    free(d->lay); free(d->wnd); free(d->st); free(d->tb); free(d->al); free(d->path); free(d);
}
