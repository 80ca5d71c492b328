// Stand-in for the CAD program's kernel under 008 Dravarel.AdkImp: checkpoints (copies of a
// drawing's records that a document can be put back to), selections (record ids in order) and the
// native clump (a polyface as its record properties).
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using AdkKernel;

namespace VELVOVO
{
    /// <summary>A kernel handle: a GCHandle to what it holds; the first field of every handled block.</summary>
    public struct IHandlable { public IntPtr handle; }

    /// <summary>A viewer's selection, which the kernel can change.</summary>
    public struct ic { public Selection selection; }
}

/// <summary>A checkpoint: a handle to a copy of the drawing's records.</summary>
public struct DmsHandle { public VELVOVO.IHandlable handle; }

/// <summary>A selection: a handle to the ids of the selected records, in the order they were added.</summary>
public struct Selection { public IntPtr items; }

/// <summary>A selection seen read-only: it refers to the kernel's selection and does not own it.</summary>
public unsafe struct NativeConstSelection
{
    public Selection* selection;

    public static NativeConstSelection* Create(NativeConstSelection* p, Selection* selection)
    {
        p->selection = selection;
        return p;
    }

    public static void Free(NativeConstSelection* p) { p->selection = null; }
}

/// <summary>A viewer window's handle.</summary>
public struct HWND__ { public IntPtr hwnd; }

/// <summary>The kernel's clump: a handle to a polyface's record properties (points, edges, faces, ...).</summary>
public unsafe struct MGDSClump
{
    public IntPtr properties;

    public static IDictionary<string, string> Properties(MGDSClump* clump)
    {
        return (IDictionary<string, string>)GCHandle.FromIntPtr(clump->properties).Target;
    }
}

public static unsafe partial class AdkNative
{
    sealed class Snapshot
    {
        public List<Rec> Recs = new List<Rec>();
        public ulong Next;
        public bool Modified;
    }

    static Rec copy(Rec r)
    {
        var c = new Rec { Id = r.Id, Parent = r.Parent, Kind = r.Kind, Deleted = r.Deleted, Tag = r.Tag };
        c.Children.AddRange(r.Children);
        foreach (var kv in r.Props) c.Props[kv.Key] = kv.Value;
        return c;
    }

    /// <summary>A checkpoint of the drawing as it stands, freed with ReleaseHandle.</summary>
    public static DmsHandle* Checkpoint(AdkDoc* doc)
    {
        Drawing d = Drawing(doc);
        var s = new Snapshot { Next = d.Next, Modified = d.Modified };
        foreach (Rec r in d.Recs.Values) s.Recs.Add(copy(r));
        var h = (DmsHandle*)Marshal.AllocHGlobal(sizeof(DmsHandle));
        h->handle.handle = GCHandle.ToIntPtr(GCHandle.Alloc(s));
        return h;
    }

    /// <summary>
    /// Puts the drawing back as it was at the checkpoint. Record ids are not reused afterwards, and a
    /// record whose name stands keeps its name pointer.
    /// </summary>
    public static void Restore(AdkDoc* doc, DmsHandle* checkpoint)
    {
        var s = (Snapshot)GCHandle.FromIntPtr(checkpoint->handle.handle).Target;
        Drawing d = Drawing(doc);
        var old = new Dictionary<ulong, Rec>(d.Recs);
        d.Recs.Clear();
        foreach (Rec saved in s.Recs)
        {
            Rec r = copy(saved), was;
            string name, oldName;
            if (old.TryGetValue(r.Id, out was) && was.NamePtr != IntPtr.Zero && r.Props.TryGetValue("name", out name)
                && was.Props.TryGetValue("name", out oldName) && name == oldName)
            {
                r.NamePtr = was.NamePtr;
                was.NamePtr = IntPtr.Zero;
            }
            d.Recs[r.Id] = r;
        }
        foreach (Rec r in old.Values)
            if (r.NamePtr != IntPtr.Zero) Marshal.FreeHGlobal(r.NamePtr);
        d.Next = Math.Max(d.Next, s.Next);
        d.Modified = s.Modified;
    }

    /// <summary>Frees a kernel handle and its block.</summary>
    public static void ReleaseHandle(VELVOVO.IHandlable* h)
    {
        if (h == null) return;
        GCHandle.FromIntPtr(h->handle).Free();
        Marshal.FreeHGlobal((IntPtr)h);
    }

    /// <summary>A new, empty viewer selection, destroyed with Module1.cjt and freed with Module1.delete.</summary>
    public static VELVOVO.ic* NewSelection()
    {
        var s = (VELVOVO.ic*)Marshal.AllocHGlobal(sizeof(VELVOVO.ic));
        s->selection.items = GCHandle.ToIntPtr(GCHandle.Alloc(new List<ulong>()));
        return s;
    }

    /// <summary>A viewer selection over the same records as s, through a handle of its own.</summary>
    public static VELVOVO.ic* ShareSelection(Selection* s)
    {
        var shared = (VELVOVO.ic*)Marshal.AllocHGlobal(sizeof(VELVOVO.ic));
        shared->selection.items = GCHandle.ToIntPtr(GCHandle.Alloc(SelectionItems(s)));
        return shared;
    }

    /// <summary>The selected record ids, which callers may change.</summary>
    public static List<ulong> SelectionItems(Selection* s)
    {
        return (List<ulong>)GCHandle.FromIntPtr(s->items).Target;
    }
}

public static unsafe partial class Module1
{
    /// <summary>Destroys a viewer selection's contents.</summary>
    public static void cjt(VELVOVO.ic* s)
    {
        if (s->selection.items != IntPtr.Zero) GCHandle.FromIntPtr(s->selection.items).Free();
        s->selection.items = IntPtr.Zero;
    }

    /// <summary>The selection a viewer selection holds.</summary>
    public static Selection* cjv(VELVOVO.ic* s) { return &s->selection; }

    /// <summary>Empties a selection.</summary>
    public static void ckl(Selection* s) { AdkNative.SelectionItems(s).Clear(); }

    /// <summary>
    /// Tells a viewer window its selection changed. The stand-in's viewers draw the selection from
    /// the drawing at each paint, so there is nothing to post.
    /// </summary>
    public static void ckg(HWND__* hwnd, uint message, int flags) { }
}
