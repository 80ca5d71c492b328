// Stand-in for the CAD program's kernel under 008 Dravarel.AdkImp: a viewer's graphics window (its
// drawing space, hover and leave messages to the viewer, overlays as transparent bitmaps composed
// over the drawing) and a plain GDI+ renderer that draws a window's primitives as lines through a
// projection the caller supplies. The kernel's own rendering (styles, fills, fonts, rasters,
// hidden lines) is not rebuilt.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using AdkKernel;

namespace AdkKernel
{
    /// <summary>Model point to display pixel.</summary>
    public delegate PointF Projection(double x, double y, double z);

    /// <summary>A viewer's graphics window: its drawing space, settings and overlays.</summary>
    public sealed class GraphicsWindow
    {
        public const int WM_USER = 0x0400;
        public Rectangle Space;
        /// <summary>Posts a message (msg, wParam, lParam) to the viewer.</summary>
        public Action<int, IntPtr, IntPtr> Post;
        /// <summary>Asks the viewer to paint again.</summary>
        public Action Repaint;
        public int Greeking;
        public bool TextAsFormulas;
        public uint RasterFlags;
        public readonly List<OverlaySurface> Overlays = new List<OverlaySurface>();
    }

    /// <summary>Told when an overlay's contents are lost and must be drawn again.</summary>
    public interface IOverlayInvalidated { void RaiseInvalidated(); }

    /// <summary>An overlay's surface: a transparent bitmap in the viewer's client pixels, whose device context stays held.</summary>
    public sealed class OverlaySurface
    {
        public GraphicsWindow Owner;
        public Bitmap Bitmap;
        public Graphics Holder;
        public IntPtr Hdc;
        public double Opacity = 1.0;
        public IOverlayInvalidated Listener;
        /// <summary>Bitmaps outgrown while a Graphics made from their device context may still draw on them.</summary>
        public readonly List<Bitmap> Retired = new List<Bitmap>();

        /// <summary>Makes the bitmap at least the given size (its contents are lost when it grows).</summary>
        public void Fit(Size size)
        {
            size = new Size(Math.Max(1, size.Width), Math.Max(1, size.Height));
            if (Bitmap != null && Bitmap.Width >= size.Width && Bitmap.Height >= size.Height)
                return;
            if (Bitmap != null)
            {
                Holder.ReleaseHdc(Hdc);
                Holder.Dispose();
                Retired.Add(Bitmap);
            }
            Bitmap = new Bitmap(size.Width, size.Height, PixelFormat.Format32bppArgb);
            Holder = Graphics.FromImage(Bitmap);
            Hdc = Holder.GetHdc();
        }

        public void Erase()
        {
            using (Graphics g = Graphics.FromImage(Bitmap))
                g.Clear(Color.Transparent);
        }
    }
}

/// <summary>The common part of the kernel's viewers: a handle to the graphics window.</summary>
public struct ViewerBase { public IntPtr state; }

/// <summary>A viewer's native graphics window.</summary>
public struct ViewGraphicsWindow { public ViewerBase viewer; }

/// <summary>A viewer's phase of extra data: how it is drawn and hit.</summary>
public struct KRPhaseHandlable { public int status; public double fading; }

/// <summary>A device context.</summary>
public struct DeviceContextHandle { }

/// <summary>A native overlay: a handle to its surface.</summary>
public unsafe struct NativeOverlay
{
    public IntPtr surface;

    OverlaySurface Surface { get { return (OverlaySurface)GCHandle.FromIntPtr(surface).Target; } }

    public void* doGetHdc() { return (void*)Surface.Hdc; }
    public double doGetOpacity() { return Surface.Opacity; }
    public void doSetOpacity(double opacity) { Surface.Opacity = opacity; }
    public void doErase() { Surface.Erase(); }
    public void doRender() { Surface.Owner.Repaint(); }
}

/// <summary>Passes an overlay's invalidation on to its managed overlay.</summary>
public unsafe struct InvalidatedOverlayAdaptor
{
    public NativeOverlay* overlay;

    public InvalidatedOverlayAdaptor* Construct(IOverlayInvalidated target, NativeOverlay* native)
    {
        overlay = native;
        ((OverlaySurface)GCHandle.FromIntPtr(native->surface).Target).Listener = target;
        fixed (InvalidatedOverlayAdaptor* self = &this)
            return self;
    }
}

public static unsafe partial class AdkNative
{
    static GraphicsWindow window(ViewGraphicsWindow* g) { return (GraphicsWindow)GCHandle.FromIntPtr(g->viewer.state).Target; }

    public static ViewGraphicsWindow* CreateGraphicsWindow(Action<int, IntPtr, IntPtr> post, Action repaint)
    {
        var g = (ViewGraphicsWindow*)@new((ulong)sizeof(ViewGraphicsWindow));
        g->viewer.state = GCHandle.ToIntPtr(GCHandle.Alloc(new GraphicsWindow { Post = post, Repaint = repaint }));
        return g;
    }

    public static void DestroyGraphicsWindow(ViewGraphicsWindow* g)
    {
        GCHandle.FromIntPtr(g->viewer.state).Free();
        delete(g, 0);
    }

    /// <summary>Sets the drawing space; when its size changes, the overlays are erased and told so.</summary>
    public static void LayoutGraphicsWindow(ViewGraphicsWindow* g, Rectangle space)
    {
        GraphicsWindow w = window(g);
        bool resized = w.Space.Size != space.Size;
        w.Space = space;
        if (!resized) return;
        foreach (OverlaySurface s in w.Overlays.ToArray())
        {
            s.Fit(new Size(space.Right, space.Bottom));
            s.Erase();
            if (s.Listener != null) s.Listener.RaiseInvalidated();
        }
    }

    /// <summary>The pointer hovers at (x, y) of the viewer: the viewer gets WM_USER+2 with the point and buttons.</summary>
    public static void HoverGraphicsWindow(ViewGraphicsWindow* g, int x, int y, int buttons)
    {
        window(g).Post(GraphicsWindow.WM_USER + 2, (IntPtr)buttons, (IntPtr)((y << 16) | (x & 0xffff)));
    }

    /// <summary>Composes the overlays, with their opacity, over what is painted in the drawing space.</summary>
    public static void ComposeOverlays(ViewGraphicsWindow* g, Graphics target)
    {
        GraphicsWindow w = window(g);
        foreach (OverlaySurface s in w.Overlays)
        {
            var matrix = new ColorMatrix { Matrix33 = (float)s.Opacity };
            using (var attributes = new ImageAttributes())
            {
                attributes.SetColorMatrix(matrix);
                target.DrawImage(s.Bitmap, w.Space, w.Space.X, w.Space.Y, w.Space.Width, w.Space.Height, GraphicsUnit.Pixel, attributes);
            }
        }
    }

    /// <summary>
    /// Draws the primitives of a window's phases (status visible or more) as lines: polylines and
    /// boundaries through their points, clumps by their edges, pictures by their corners, texts as
    /// their text at their origin. A primitive's "argb" colour is kept unless mono is set.
    /// </summary>
    public static void DrawWindow(AdkDoc* doc, ulong windowRec, Graphics g, Projection project, bool mono, float lineWidth)
    {
        foreach (ulong layer in PhaseLayers(doc, windowRec, 1))
            foreach (ulong prim in Primitives(doc, layer))
            {
                Color color = Color.Black;
                string c = GetText(doc, prim, "color");
                if (!mono && c != null && c.StartsWith("argb "))
                    color = Color.FromArgb(int.Parse(c.Substring(5), System.Globalization.CultureInfo.InvariantCulture));
                using (var pen = new Pen(color, lineWidth))
                    DrawPrimitive(doc, prim, g, project, pen);
                double[] axes = GetNumbers(doc, prim, "axes");
                string text = GetText(doc, prim, "text");
                if (axes.Length >= 3 && text != null)
                    using (var brush = new SolidBrush(color))
                        g.DrawString(System.Text.RegularExpressions.Regex.Replace(text, "<[^>]*>", ""), SystemFonts.DefaultFont, brush, project(axes[0], axes[1], axes[2]));
            }
    }

    /// <summary>Draws a primitive's lines with the pen.</summary>
    public static void DrawPrimitive(AdkDoc* doc, ulong prim, Graphics g, Projection project, Pen pen)
    {
        foreach (double[] line in Lines(doc, prim))
        {
            var pts = new PointF[line.Length / 3];
            for (int i = 0; i < pts.Length; i++) pts[i] = project(line[3 * i], line[3 * i + 1], line[3 * i + 2]);
            if (pts.Length > 1) g.DrawLines(pen, pts);
        }
    }

    /// <summary>The layer records of a window's phases whose status is at least minStatus.</summary>
    public static List<ulong> PhaseLayers(AdkDoc* doc, ulong windowRec, int minStatus)
    {
        var layers = new List<ulong>();
        foreach (ulong phase in Children(doc, windowRec, RecKind.Phase))
        {
            if ((int)GetNumber(doc, phase, "status", 1) < minStatus) continue;
            string link = GetText(doc, phase, "layer") ?? "0";
            ulong layer = FindChild(doc, 0, RecKind.Layer, "link", link);
            if (layer != ulong.MaxValue) layers.Add(layer);
        }
        return layers;
    }

    /// <summary>The primitive records under a record, with their object records: (object, primitive) pairs.</summary>
    public static List<ulong> Primitives(AdkDoc* doc, ulong rec)
    {
        var found = new List<ulong>();
        foreach (ulong c in Drawing(doc).Get(rec).Children)
        {
            RecKind kind = KindOf(doc, c);
            if (kind == RecKind.Primitive) found.Add(c);
            else if (kind == RecKind.Obj || kind == RecKind.Ocd) found.AddRange(Primitives(doc, c));
        }
        return found;
    }

    /// <summary>A primitive's lines, each as x y z per point.</summary>
    public static List<double[]> Lines(AdkDoc* doc, ulong prim)
    {
        var lines = new List<double[]>();
        double[] p = GetNumbers(doc, prim, "points");
        double[] e = GetNumbers(doc, prim, "edges");
        double[] c = GetNumbers(doc, prim, "corners");
        if (e.Length > 0)
            for (int i = 0; i + 2 < e.Length; i += 3)
                lines.Add(new[] { p[3 * (int)e[i]], p[3 * (int)e[i] + 1], p[3 * (int)e[i] + 2],
                    p[3 * (int)e[i + 1]], p[3 * (int)e[i + 1] + 1], p[3 * (int)e[i + 1] + 2] });
        else if (c.Length >= 9)
            // bottom left, bottom right, top left: the top right is their sum less the bottom left
            lines.Add(new[] { c[0], c[1], c[2], c[3], c[4], c[5], c[3] + c[6] - c[0], c[4] + c[7] - c[1], c[5] + c[8] - c[2], c[6], c[7], c[8], c[0], c[1], c[2] });
        else if (p.Length >= 6 && GetText(doc, prim, "type") != "text")
            lines.Add(p);
        return lines;
    }
}

public static unsafe partial class Module1
{
    /// <summary>Keeps the display settings for the graphics window.</summary>
    public static void dsh(ViewGraphicsWindow* g, int greeking, bool textAsFormulas, bool printing, uint rasterFlags)
    {
        GraphicsWindow w = (GraphicsWindow)GCHandle.FromIntPtr(g->viewer.state).Target;
        w.Greeking = greeking;
        w.TextAsFormulas = textAsFormulas;
        w.RasterFlags = rasterFlags;
    }

    /// <summary>The pointer left the drawing space: the viewer gets WM_USER+1.</summary>
    public static void dsj(ViewGraphicsWindow* g)
    {
        GraphicsWindow w = (GraphicsWindow)GCHandle.FromIntPtr(g->viewer.state).Target;
        w.Post(GraphicsWindow.WM_USER + 1, IntPtr.Zero, IntPtr.Zero);
    }

    /// <summary>Constructs an overlay of the viewer's graphics window, reaching over its drawing space.</summary>
    public static NativeOverlay* dsp(NativeOverlay* overlay, ViewerBase* viewer)
    {
        GraphicsWindow w = (GraphicsWindow)GCHandle.FromIntPtr(viewer->state).Target;
        var s = new OverlaySurface { Owner = w };
        s.Fit(new Size(w.Space.Right, w.Space.Bottom));
        w.Overlays.Add(s);
        overlay->surface = GCHandle.ToIntPtr(GCHandle.Alloc(s));
        return overlay;
    }

    /// <summary>Destroys an overlay: it leaves its graphics window, which paints again.</summary>
    public static void dsq(NativeOverlay* overlay)
    {
        GCHandle h = GCHandle.FromIntPtr(overlay->surface);
        var s = (OverlaySurface)h.Target;
        s.Owner.Overlays.Remove(s);
        s.Holder.ReleaseHdc(s.Hdc);
        s.Holder.Dispose();
        s.Listener = null;
        h.Free();
        s.Owner.Repaint();
    }

    /// <summary>
    /// A device's capabilities. This stand-in drives no device and knows none of its metrics: the
    /// physical page size and offsets (110 to 113) read 0.
    /// </summary>
    public static int GetDeviceCaps(DeviceContextHandle* hdc, int index) { return 0; }
}
