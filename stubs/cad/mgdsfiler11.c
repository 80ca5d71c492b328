/* Stand-in for the CAD program's filer library mgdsfiler11.dll: reads .man drawing files and
 * project files in the stand-in's plain format (model.h; README.md, "Stand-in formats"). Only the
 * calls 013 makes for its programs are here. File, database and query ids start at 1. */
#include "model.h"
#include <stdlib.h>
#include <string.h>

typedef struct { Drawing *d; int lay, obj; char *lpat, *opat, *mnem, *mval; } Open;   /* a file and its search */
static Open files[32], dbs[32], prj;
static struct { int db, pos, kind; char *filter; } q[32];
static int inits;

static int open_in(Open *t, const char *path)
{
    for (int i = 1; i < 32; i++)
        if (!t[i].d) { memset(&t[i], 0, sizeof t[i]); return (t[i].d = dwg_load(path)) ? i : -1; }
    return -1;
}
static Open *get(Open *t, int id) { return id > 0 && id < 32 && t[id].d ? &t[id] : NULL; }
static int close_in(Open *t, int id)
{
    Open *o = get(t, id);
    if (!o) return 0;
    dwg_free(o->d);
    free(o->lpat); free(o->opat); free(o->mnem); free(o->mval);
    memset(o, 0, sizeof *o);
    return 1;
}

int CFInitialise(void) { inits++; return 1; }
int CFShutdown(void) { if (inits > 0) inits--; return 1; }
int CFOpenManFileW(const wch *name) { return open_in(files, u8(name)); }
int CFCloseManFile(int id) { return close_in(files, id); }

/* walks the file's objects from (lay, obj) on, by the patterns kept in o */
static int next_object(Open *o, wch *lname, int *llink, wch *oname, int *olink)
{
    for (; o->lay < o->d->nl; o->lay++, o->obj = 0) {
        Layer *l = &o->d->lay[o->lay];
        if (!wild(o->lpat, l->name)) continue;
        for (; o->obj < l->no; o->obj++)
            if (wild(o->opat, l->objs[o->obj].name)) {
                put16(lname, 1281, l->name); put16(oname, 1281, l->objs[o->obj].name);
                *llink = l->link; *olink = l->objs[o->obj].link;
                o->obj++;
                return 1;
            }
    }
    return 0;
}
int CFFindFirstObjectWF(int id, int flags, wch *lname, int *llink, wch *oname, int *olink)
{
    Open *o = get(files, id);
    if (!o) return 0;
    setstr(&o->lpat, u8(lname)); setstr(&o->opat, u8(oname));
    o->lay = o->obj = 0;
    return next_object(o, lname, llink, oname, olink);
}
int CFFindNextObjectWF(int id, wch *lname, int *llink, wch *oname, int *olink)
{
    Open *o = get(files, id);
    return o ? next_object(o, lname, llink, oname, olink) : 0;
}

/* project layers: the layer lines of the project file, by name pattern and optional attribute */
int CFFindNextPrjLayer(void)
{
    for (; prj.d && prj.lay < prj.d->nl; prj.lay++) {
        Layer *l = &prj.d->lay[prj.lay];
        const char *v = prj.mnem && *prj.mnem ? att_get(&l->atts, prj.mnem) : "";
        if (wild(prj.lpat, l->name) && v && wild(prj.mval, v)) { prj.lay++; return l->link; }
    }
    return 0;
}
int CFFindFirstPrjLayerW(const wch *db, const wch *lname, const wch *mnem, const wch *mval)
{
    if (prj.d) dwg_free(prj.d);
    free(prj.lpat); free(prj.mnem); free(prj.mval);
    memset(&prj, 0, sizeof prj);
    prj.d = dwg_load(u8(db));
    prj.lpat = xstrdup(u8(lname)); prj.mnem = xstrdup(mnem ? u8(mnem) : ""); prj.mval = xstrdup(mval ? u8(mval) : "");
    return CFFindNextPrjLayer();
}

/* project database: alias lines of the project file; relative paths are taken from its folder */
int CFDBOpenW(const wch *file) { return open_in(dbs, u8(file)); }
int CFDBClose(int id) { return close_in(dbs, id); }
int CFDBMakeAbsoluteWF(int id, const wch *file, wch *b, int max)
{
    Open *o = get(dbs, id);
    if (!o) return 0;
    char *f = u8(file), buf[8192];
    const char *dir = o->d->path, *end = strrchr(dir, '/');
    if (f[0] == '/' || f[0] == '\\' || (f[0] && f[1] == ':') || !end) return put16(b, max, f);
    snprintf(buf, sizeof buf, "%.*s/%s", (int)(end - dir), dir, f);
    return put16(b, max, buf);
}
int CFDBAliasDerefWF(int id, const wch *name, int kind, int *expandable, wch *b, int max)
{
    Open *o = get(dbs, id);
    char *n = u8(name);
    for (int i = 0; o && i < o->d->na; i++)
        if (o->d->al[i].kind == kind && !strcasecmp(o->d->al[i].name, n)) {
            *expandable = o->d->al[i].expandable;
            return put16(b, max, o->d->al[i].path);
        }
    return 0;
}
static Alias *q_rec(int h)
{
    if (h < 1 || h >= 32 || !q[h].db || !get(dbs, q[h].db)) return NULL;
    Drawing *d = dbs[q[h].db].d;
    for (; q[h].pos < d->na; q[h].pos++)
        if (d->al[q[h].pos].kind == q[h].kind && wild(q[h].filter, d->al[q[h].pos].name)) return &d->al[q[h].pos];
    return NULL;
}
int CFQAliasOpenW(int db, int readOnly, const wch *filter, int kind)
{
    if (!get(dbs, db)) return -1;
    for (int h = 1; h < 32; h++)
        if (!q[h].db) { q[h].db = db; q[h].pos = 0; q[h].kind = kind; q[h].filter = xstrdup(u8(filter)); return h; }
    return -1;
}
int CFQAliasClose(int h)
{
    if (h < 1 || h >= 32 || !q[h].db) return 0;
    free(q[h].filter);
    q[h].db = 0;
    return 1;
}
int CFQAliasHasCurrentRecord(int h) { return q_rec(h) != NULL; }
int CFQAliasMoveNext(int h)
{
    if (!q_rec(h)) return 0;
    q[h].pos++;
    return q_rec(h) != NULL;
}
int CFQAliasGetNameWF(int h, wch *b, int max)
{
    Alias *a = q_rec(h);
    return a ? put16(b, max, a->name) : 0;
}
