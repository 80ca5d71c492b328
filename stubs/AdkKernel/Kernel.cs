// Stand-in for the CAD program's kernel under 008 Dravarel.AdkImp: the native entry points and
// native types that 008's managed half calls (the kernel itself, a host, is not rebuilt). A native
// document (AdkDoc) holds a handle to an in-memory Drawing (Drawing.cs); records are addressed by
// their ulong id, as 008's wrappers keep them.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using AdkKernel;

/// <summary>A native document: a handle to its drawing.</summary>
public struct AdkDoc { public IntPtr drawing; }

/// <summary>A native document seen read-only; laid out as AdkDoc.</summary>
public struct ConstMGDSDocument { public IntPtr drawing; }

/// <summary>The native application.</summary>
public struct AdkApp { public double rasterCache; }

public static unsafe partial class AdkNative
{
    static double s_rasterCache = 0.25;

    public static AdkDoc* Wrap(Drawing d)
    {
        var doc = (AdkDoc*)Marshal.AllocHGlobal(sizeof(AdkDoc));
        doc->drawing = GCHandle.ToIntPtr(GCHandle.Alloc(d));
        return doc;
    }

    public static Drawing Drawing(AdkDoc* doc)
    {
        return (Drawing)GCHandle.FromIntPtr(doc->drawing).Target;
    }

    public static AdkDoc* CreateDocument(string name) { return Wrap(new Drawing(name)); }

    /// <summary>Opens a drawing file, named by the path it is opened by; a file that is no drawing throws InvalidDataException.</summary>
    public static AdkDoc* OpenDocument(string path)
    {
        Drawing d = AdkKernel.Drawing.Load(path);
        d.Recs[0].Props["name"] = path;
        return Wrap(d);
    }

    public static AdkDoc* ReadDocument(string name, Stream stream)
    {
        Drawing d = AdkKernel.Drawing.Read(new StreamReader(stream, Encoding.UTF8));
        d.Recs[0].Props["name"] = name;
        d.Modified = true;
        return Wrap(d);
    }

    public static void CloseDocument(AdkDoc* doc)
    {
        if (doc == null) return;
        GCHandle h = GCHandle.FromIntPtr(doc->drawing);
        foreach (Rec r in ((Drawing)h.Target).Recs.Values)
            if (r.NamePtr != IntPtr.Zero) Marshal.FreeHGlobal(r.NamePtr);
        h.Free();
        Marshal.FreeHGlobal((IntPtr)doc);
    }

    public static void Save(AdkDoc* doc, string path) { Drawing(doc).Save(path); }

    /// <summary>Writes the given top records (0: the whole document) as a drawing file to a stream.</summary>
    public static void Write(AdkDoc* doc, Stream stream, ulong[] tops)
    {
        var w = new StreamWriter(stream, new UTF8Encoding(false));
        Drawing(doc).Write(w, tops);
        w.Flush();
    }

    public static string PathOf(AdkDoc* doc) { return Drawing(doc).Path; }
    public static bool IsModified(AdkDoc* doc) { return Drawing(doc).Modified; }

    public static ulong[] Children(AdkDoc* doc, ulong parent, RecKind kind)
    {
        Drawing d = Drawing(doc);
        var list = new List<ulong>();
        foreach (ulong c in d.Get(parent).Children)
            if (d.Recs[c].Kind == kind) list.Add(c);
        return list.ToArray();
    }

    public static ulong NewRecord(AdkDoc* doc, ulong parent, RecKind kind, ulong before)
    {
        return Drawing(doc).Add(parent, kind, before).Id;
    }

    public static ulong CopyRecord(AdkDoc* from, ulong rec, AdkDoc* to, ulong parent, ulong before)
    {
        return Drawing(to).CopyFrom(Drawing(from), rec, parent, before).Id;
    }

    public static void MoveRecord(AdkDoc* doc, ulong rec, ulong parent, ulong before) { Drawing(doc).Move(rec, parent, before); }
    public static void DeleteRecord(AdkDoc* doc, ulong rec) { Drawing(doc).Delete(rec); }

    public static bool IsDeleted(AdkDoc* doc, ulong rec)
    {
        Rec r;
        return doc == null || !Drawing(doc).Recs.TryGetValue(rec, out r) || r.Deleted;
    }

    public static ulong ParentOf(AdkDoc* doc, ulong rec) { return Drawing(doc).Get(rec).Parent; }
    public static RecKind KindOf(AdkDoc* doc, ulong rec) { return Drawing(doc).Get(rec).Kind; }

    /// <summary>A property's text, or null when it is not set.</summary>
    public static string GetText(AdkDoc* doc, ulong rec, string key)
    {
        string v;
        return Drawing(doc).Get(rec).Props.TryGetValue(key, out v) ? v : null;
    }

    /// <summary>Sets a property; null removes it. The drawing becomes modified.</summary>
    public static void SetText(AdkDoc* doc, ulong rec, string key, string value)
    {
        Drawing d = Drawing(doc);
        Rec r = d.Get(rec);
        if (value == null) r.Props.Remove(key); else r.Props[key] = value;
        if (key == "name" && r.NamePtr != IntPtr.Zero) { Marshal.FreeHGlobal(r.NamePtr); r.NamePtr = IntPtr.Zero; }
        d.Modified = true;
    }

    public static double GetNumber(AdkDoc* doc, ulong rec, string key, double dflt)
    {
        string v = GetText(doc, rec, key);
        return v == null ? dflt : double.Parse(v, CultureInfo.InvariantCulture);
    }

    public static void SetNumber(AdkDoc* doc, ulong rec, string key, double value)
    {
        SetText(doc, rec, key, value.ToString("R", CultureInfo.InvariantCulture));
    }

    /// <summary>A list of numbers, empty when the property is not set.</summary>
    public static double[] GetNumbers(AdkDoc* doc, ulong rec, string key)
    {
        string v = GetText(doc, rec, key);
        if (string.IsNullOrEmpty(v)) return new double[0];
        string[] parts = v.Split(' ');
        var a = new double[parts.Length];
        for (int i = 0; i < parts.Length; i++) a[i] = double.Parse(parts[i], CultureInfo.InvariantCulture);
        return a;
    }

    public static void SetNumbers(AdkDoc* doc, ulong rec, string key, double[] values)
    {
        var parts = new string[values.Length];
        for (int i = 0; i < values.Length; i++) parts[i] = values[i].ToString("R", CultureInfo.InvariantCulture);
        SetText(doc, rec, key, string.Join(" ", parts));
    }

    /// <summary>The first child of a kind whose property key equals value, or ulong.MaxValue.</summary>
    public static ulong FindChild(AdkDoc* doc, ulong parent, RecKind kind, string key, string value)
    {
        foreach (ulong c in Children(doc, parent, kind))
            if (GetText(doc, c, key) == value) return c;
        return ulong.MaxValue;
    }

    /// <summary>The record's name as a native UTF-16 string; the same pointer while the name stands.</summary>
    public static IntPtr NamePointer(AdkDoc* doc, ulong rec)
    {
        Rec r = Drawing(doc).Get(rec);
        if (r.NamePtr == IntPtr.Zero)
        {
            string name;
            r.Props.TryGetValue("name", out name);
            r.NamePtr = Marshal.StringToHGlobalUni(name ?? "");
        }
        return r.NamePtr;
    }

    /// <summary>The record whose name pointer this is, or ulong.MaxValue.</summary>
    public static ulong RecordOfName(AdkDoc* doc, IntPtr name)
    {
        foreach (Rec r in Drawing(doc).Recs.Values)
            if (!r.Deleted && r.NamePtr == name) return r.Id;
        return ulong.MaxValue;
    }

    public static object GetTag(AdkDoc* doc, ulong rec) { return Drawing(doc).Get(rec).Tag; }
    public static void SetTag(AdkDoc* doc, ulong rec, object tag) { Drawing(doc).Get(rec).Tag = tag; Drawing(doc).Modified = true; }

    /// <summary>
    /// Bounds of the "points" (x y z ...) of a record and its descendants: lo x y z, hi x y z; an
    /// empty array when there are none.
    /// </summary>
    public static double[] Bounds(AdkDoc* doc, ulong rec)
    {
        var b = new double[] { double.MaxValue, double.MaxValue, double.MaxValue, double.MinValue, double.MinValue, double.MinValue };
        bool any = false;
        var todo = new Stack<ulong>();
        todo.Push(rec);
        Drawing d = Drawing(doc);
        while (todo.Count > 0)
        {
            ulong id = todo.Pop();
            double[] p = GetNumbers(doc, id, "points");
            for (int i = 0; i + 2 < p.Length; i += 3)
            {
                any = true;
                for (int k = 0; k < 3; k++)
                {
                    b[k] = Math.Min(b[k], p[i + k]);
                    b[k + 3] = Math.Max(b[k + 3], p[i + k]);
                }
            }
            foreach (ulong c in d.Get(id).Children) todo.Push(c);
        }
        return any ? b : new double[0];
    }

    /// <summary>
    /// Matches a name against a wildcard pattern: * any characters, ? one character, # one digit;
    /// case is ignored. A null pattern matches every name.
    /// </summary>
    public static bool WildMatch(string pattern, string name)
    {
        if (pattern == null) return true;
        var re = new StringBuilder("^");
        foreach (char c in pattern)
            re.Append(c == '*' ? ".*" : c == '?' ? "." : c == '#' ? "[0-9]" : System.Text.RegularExpressions.Regex.Escape(c.ToString()));
        return System.Text.RegularExpressions.Regex.IsMatch(name ?? "", re.Append('$').ToString(),
            System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.Singleline);
    }

    /// <summary>A list of texts: the count under key, each text under key.index.</summary>
    public static string[] GetTexts(AdkDoc* doc, ulong rec, string key)
    {
        var texts = new string[(int)GetNumber(doc, rec, key, 0)];
        for (int i = 0; i < texts.Length; i++) texts[i] = GetText(doc, rec, key + "." + i) ?? "";
        return texts;
    }

    public static void SetTexts(AdkDoc* doc, ulong rec, string key, string[] texts)
    {
        int old = (int)GetNumber(doc, rec, key, 0);
        for (int i = texts.Length; i < old; i++) SetText(doc, rec, key + "." + i, null);
        for (int i = 0; i < texts.Length; i++) SetText(doc, rec, key + "." + i, texts[i] ?? "");
        SetNumber(doc, rec, key, texts.Length);
    }

    /// <summary>
    /// A native copy of an attribute record (type, mnemonic, values or texts), freed with
    /// FreeAttribute. A link value takes LinkWidth numbers.
    /// </summary>
    public static KRAttribute* AttributeSnapshot(AdkDoc* doc, ulong rec)
    {
        var a = (KRAttribute*)Marshal.AllocHGlobal(sizeof(KRAttribute));
        *a = default(KRAttribute);
        a->type = (AttType)(int)GetNumber(doc, rec, "type", 0);
        a->mnemonic = Marshal.StringToHGlobalUni(GetText(doc, rec, "mnemonic") ?? "");
        double[] values = GetNumbers(doc, rec, "values");
        string[] texts = GetTexts(doc, rec, "texts");
        a->element = (double*)Marshal.AllocHGlobal(Math.Max(1, values.Length) * sizeof(double));
        for (int i = 0; i < values.Length; i++) a->element[i] = values[i];
        a->texts = (IntPtr*)Marshal.AllocHGlobal(Math.Max(1, texts.Length) * IntPtr.Size);
        for (int i = 0; i < texts.Length; i++) a->texts[i] = Marshal.StringToHGlobalUni(texts[i]);
        a->count = (ulong)(a->type == AttType.eASCIISTR || a->type == AttType.eURL ? texts.Length
            : a->type == AttType.eLINK ? values.Length / KRAttribute.LinkWidth : values.Length);
        a->allocSize = (ulong)(sizeof(KRAttribute) + values.Length * sizeof(double) + texts.Length * IntPtr.Size);
        a->hdr.numVal = a->count;
        a->hdr.alloc = a->allocSize;
        a->parm.u.pn = a->element;
        return a;
    }

    public static void FreeAttribute(KRAttribute* a)
    {
        if (a == null) return;
        for (ulong i = 0; (a->type == AttType.eASCIISTR || a->type == AttType.eURL) && i < a->count; i++)
            Marshal.FreeHGlobal(a->texts[i]);
        Marshal.FreeHGlobal((IntPtr)a->texts);
        Marshal.FreeHGlobal((IntPtr)a->element);
        Marshal.FreeHGlobal(a->mnemonic);
        Marshal.FreeHGlobal((IntPtr)a);
    }

    /// <summary>The index-th value of a numeric attribute; an index out of range throws.</summary>
    public static double GetDoubleDatum_attp(KRAttribute* a, ulong index)
    {
        if (index >= a->count) throw new ArgumentOutOfRangeException("index");
        return a->element[index];
    }

    public static int GetIntegerDatum_attp(KRAttribute* a, ulong index) { return (int)GetDoubleDatum_attp(a, index); }

    /// <summary>A date from its day count since 17 November 1858; NaN is no date.</summary>
    public static DateTime? getNullableDateTime(double days)
    {
        if (double.IsNaN(days)) return null;
        return new DateTime(1858, 11, 17).AddDays(days);
    }

    /// <summary>This kernel does not expand instances, so no object record is a proxy.</summary>
    public static bool IsProxy(EquationLayout* rec) { return false; }

    /// <summary>The session's raster tile cache, as a fraction of memory.</summary>
    public static double RasterCache { get { return s_rasterCache; } set { s_rasterCache = value; } }

    public static void* @new(ulong size) { return (void*)Marshal.AllocHGlobal((IntPtr)(long)size); }
    public static void delete(void* p, ulong size) { Marshal.FreeHGlobal((IntPtr)p); }
}

/// <summary>The kernel's global functions, under the names the mixed-mode image gave them.</summary>
public static unsafe partial class Module1
{
    /// <summary>Gets the raster cache fraction.</summary>
    public static double dlm() { return AdkNative.RasterCache; }

    /// <summary>Sets the raster cache fraction (0 to 1).</summary>
    public static void dll(double value)
    {
        if (value < 0.0 || value > 1.0) throw new ArgumentOutOfRangeException("value");
        AdkNative.RasterCache = value;
    }

    /// <summary>The hit a native link describes, made by the document that holds it.</summary>
    public static T brt<T>(IHitSource<T> document, object interlock, KRLink* link)
    {
        var values = new double[KRAttribute.LinkWidth];
        for (int i = 0; i < values.Length; i++) values[i] = link->values[i];
        return document.HitOf(values);
    }

    /// <summary>The attribute's type.</summary>
    public static AttType cqg(KRAttribute* a) { return a->type; }

    /// <summary>The attribute's native size.</summary>
    public static ulong cdo(KRAttribute* a) { return a->allocSize; }

    /// <summary>The number of texts.</summary>
    public static int bps(KRAttribute* a) { return (int)a->count; }

    /// <summary>The index-th text.</summary>
    public static string bpt(KRAttribute* a, int index)
    {
        if (index < 0 || (ulong)index >= a->count) throw new ArgumentOutOfRangeException("index");
        return Marshal.PtrToStringUni(a->texts[index]);
    }

    /// <summary>Whether a text is among the texts.</summary>
    public static bool bpv(KRAttribute* a, string value) { return bpx(a, value) >= 0; }

    /// <summary>Copies the texts into an array from position index.</summary>
    public static void bpw(KRAttribute* a, Array array, int index)
    {
        for (int i = 0; i < (int)a->count; i++) array.SetValue(bpt(a, i), index + i);
    }

    /// <summary>The position of a text, or -1.</summary>
    public static int bpx(KRAttribute* a, string value)
    {
        for (int i = 0; i < (int)a->count; i++) if (bpt(a, i) == value) return i;
        return -1;
    }

    /// <summary>The texts as one, a line each.</summary>
    public static string bpu(KRAttribute* a)
    {
        var lines = new string[(int)a->count];
        for (int i = 0; i < lines.Length; i++) lines[i] = bpt(a, i);
        return string.Join("\n", lines);
    }

    /// <summary>The number of values.</summary>
    public static ulong cdm(KRAttribute* a) { return a->count; }

    /// <summary>A count or position as an int; one that does not fit throws.</summary>
    public static int bwn(ulong value) { return checked((int)value); }

    /// <summary>The index-th enumeration value.</summary>
    public static int duj(KRAttribute* a, ulong index) { return AdkNative.GetIntegerDatum_attp(a, index); }

    /// <summary>The index-th integer value.</summary>
    public static int cqy(KRAttribute* a, ulong index) { return AdkNative.GetIntegerDatum_attp(a, index); }

    /// <summary>The index-th stored double value.</summary>
    public static double cdp(KRAttribute* a, ulong index) { return AdkNative.GetDoubleDatum_attp(a, index); }

    /// <summary>Copies an 8-byte native record.</summary>
    public static void bzd(void* target, void* source) { *(long*)target = *(long*)source; }

    /// <summary>Destroys an 8-byte native record.</summary>
    public static void bze(void* record) { *(long*)record = 0; }

    public static void* @new(ulong size) { return AdkNative.@new(size); }
    public static void delete(void* p, ulong size) { AdkNative.delete(p, size); }
    public static void delete(void* p) { AdkNative.delete(p, 0); }
}

namespace MGDS14M5
{
    /// <summary>The kernel's file services.</summary>
    public static class MGDSServices
    {
        /// <summary>
        /// Expands %VARIABLE% parts from the environment; a ", " joins a sub-folder, as in
        /// "%GDS_ADK_HOME%, Plugin". An unset variable stands for the program's folder.
        /// </summary>
        public static string ResolveFilePath(string spec)
        {
            string[] parts = spec.Split(new[] { ", " }, StringSplitOptions.None);
            string path = System.Text.RegularExpressions.Regex.Replace(parts[0], "%([^%]+)%", m =>
                Environment.GetEnvironmentVariable(m.Groups[1].Value) ?? AppDomain.CurrentDomain.BaseDirectory);
            for (int i = 1; i < parts.Length; i++) path = Path.Combine(path, parts[i]);
            return path;
        }
    }
}

/// <summary>The kernel's licence manager. This stand-in has no licences: it always refuses.</summary>
public static class AdkLicenseManager
{
    public static string ValidateLicense(Type type, object instance, System.ComponentModel.LicenseContext context)
    {
        throw new System.ComponentModel.LicenseException(type, instance, "No ADK licence is available.");
    }
}

/// <summary>The options a licence may cover.</summary>
public enum AdkLicenseOptions { None = 0, Viewer = 1, Editor = 2 }

/// <summary>A snap the kernel found: the snapped point and its snap code.</summary>
public struct SNAP { public double x, y, z; public int code; }

/// <summary>The types of attribute data.</summary>
public enum AttType { eASCIISTR, eENUM, eDOUBLE, eFLOAT, eINTEGER, eLENGTH, eAREA, eVOLUME, eDATE, eURL, eLINK }

/// <summary>An object record, as the kernel's enumerators hand it out (its record id).</summary>
public struct EquationLayout { }

/// <summary>A primitive record, as the kernel's enumerators hand it out (its record id).</summary>
public struct AreaLayout { }

/// <summary>The filter of a phase enumeration: the object name pattern (native UTF-16) and the accessibility.</summary>
public struct SetEditRange { public IntPtr pattern; public int accessibility; }

/// <summary>A phase enumeration: the records found (a native ulong array), their count and the position.</summary>
public struct OVPEnum { public IntPtr recs; public int count; public int index; }

/// <summary>The kernel's enumeration of the objects and primitives a phase draws.</summary>
public static unsafe class MGD
{
    public static void* @new(ulong size) { return AdkNative.@new(size); }
    public static void delete(void* p, ulong size) { AdkNative.delete(p, size); }

    public static SetEditRange* initSetEditRange(SetEditRange* range, string wildname, int accessibility)
    {
        range->pattern = wildname == null ? IntPtr.Zero : Marshal.StringToHGlobalUni(wildname);
        range->accessibility = accessibility;
        return range;
    }

    public static void destroySetEditRange(SetEditRange* range)
    {
        if (range->pattern != IntPtr.Zero) Marshal.FreeHGlobal(range->pattern);
        range->pattern = IntPtr.Zero;
    }

    /// <summary>
    /// Collects, in drawing order, the objects of the layer (under its object classes) whose class
    /// name matches the filter, or, with primitives set, the primitives of those objects and of the
    /// objects nested in them.
    /// </summary>
    public static OVPEnum* initOVPEnum(OVPEnum* e, AdkDoc* doc, ulong layerRec, SetEditRange* filter, bool primitives)
    {
        Drawing d = AdkNative.Drawing(doc);
        string pattern = filter->pattern == IntPtr.Zero ? null : Marshal.PtrToStringUni(filter->pattern);
        var found = new List<ulong>();
        foreach (ulong ocd in AdkNative.Children(doc, layerRec, RecKind.Ocd))
        {
            string name;
            d.Get(ocd).Props.TryGetValue("name", out name);
            if (!AdkNative.WildMatch(pattern, name)) continue;
            foreach (ulong obj in AdkNative.Children(doc, ocd, RecKind.Obj))
                if (primitives) collectPrimitives(doc, obj, found); else found.Add(obj);
        }
        e->count = found.Count;
        e->index = 0;
        e->recs = Marshal.AllocHGlobal(Math.Max(1, found.Count) * sizeof(ulong));
        for (int i = 0; i < found.Count; i++) ((ulong*)e->recs)[i] = found[i];
        return e;
    }

    static void collectPrimitives(AdkDoc* doc, ulong obj, List<ulong> found)
    {
        found.AddRange(AdkNative.Children(doc, obj, RecKind.Primitive));
        foreach (ulong inner in AdkNative.Children(doc, obj, RecKind.Obj)) collectPrimitives(doc, inner, found);
        foreach (ulong ocd in AdkNative.Children(doc, obj, RecKind.Ocd))
            foreach (ulong inner in AdkNative.Children(doc, ocd, RecKind.Obj)) collectPrimitives(doc, inner, found);
    }

    /// <summary>The next record, or ulong.MaxValue at the end.</summary>
    public static ulong nextOVPEnum(OVPEnum* e)
    {
        return e->index < e->count ? ((ulong*)e->recs)[e->index++] : ulong.MaxValue;
    }

    public static void destroyOVPEnum(OVPEnum* e)
    {
        if (e->recs != IntPtr.Zero) Marshal.FreeHGlobal(e->recs);
        e->recs = IntPtr.Zero;
    }

    /// <summary>This kernel does not expand instances, so no record is a proxy of an instanced one.</summary>
    public static bool isObjProxy(EquationLayout* rec) { return false; }

    public static bool isPrimitiveProxy(AreaLayout* rec) { return false; }
}

public unsafe struct KRAttributeHeader { public ulong numVal; public ulong alloc; }
public unsafe struct KRAttributeValues { public double* pn; }
public unsafe struct KRAttributeParm { public KRAttributeValues u; }

/// <summary>A native attribute: its values (element, also hdr/parm) or texts, type and mnemonic.</summary>
public unsafe struct KRAttribute
{
    /// <summary>The numbers a link value takes: geometry, snap type, x, y, z, layer, object and primitive records, index, distance, justification.</summary>
    public const int LinkWidth = 11;
    public ulong count;
    public ulong allocSize;
    public double* element;
    public KRAttributeHeader hdr;
    public KRAttributeParm parm;
    public AttType type;
    public IntPtr mnemonic;
    public IntPtr* texts;

    public double atSingleGet(int index)
    {
        if (index < 0 || (ulong)index >= count) throw new ArgumentOutOfRangeException("index");
        return element[index];
    }
}

/// <summary>A native link to a place in a drawing, numbered as a link attribute value (KRAttribute.LinkWidth numbers).</summary>
public unsafe struct KRLink { public fixed double values[KRAttribute.LinkWidth]; }

/// <summary>A document that makes hits from native links.</summary>
public interface IHitSource<T> { T HitOf(double[] link); }
