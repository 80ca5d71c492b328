/*
 * Connects a WinForms viewer control to a kernel graphics window and draws a window's content into
 * the control. graphicsChild creates the native window the first time any entry point needs it. It
 * routes kernel messages back to the control through post and turns repaint requests into
 * Invalidate; layout, hover and paint all reach it. The view stored by SetWindow or PutView stays
 * unfitted in m_view. The public model and display conversions go through GetView, which stretches
 * it to the drawing space's proportions, and then through toDisplay or toModel. ViewerOverlay
 * draws in the same client pixels by calling those same conversions.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Dravarel.Adk;
using Dravarel.Adk.UI;
using AdkKernel;
using Point = Dravarel.Adk.Point;
using View = Dravarel.Adk.View;
using DrawMode = Dravarel.Adk.UI.DrawMode;

namespace Dravarel.AdkImp
{
    /// <summary>
    /// The viewer's half over the kernel's graphics window: the view as put is kept here and shown
    /// widened to the drawing space's proportions; display points are the viewer's client pixels.
    /// </summary>
    public partial class ViewerImp
    {
        /// <summary>
        /// Kept as put, not fitted: GetView widens a copy on each call, so repeated resizes never
        /// compound the widening.
        /// </summary>
        [NonSerialized] private View m_view;
        /// <summary>
        /// The control found from the handle when the graphics window was made; null until then,
        /// and repaint requests are only sent while it is set and not disposed.
        /// </summary>
        [NonSerialized] private Control m_viewer;

        /// <summary>The viewer's graphics window, made on first need for the viewer's handle.</summary>
        internal unsafe ViewGraphicsWindow* graphicsChild(IntPtr hwnd)
        {
            // The native window is made once per instance and never after disposal, so after
            // disposeUnmanaged this returns null and callers skip their native calls.
            if (m_graphics == null && !m_disposed)
            {
                Control viewer = Control.FromHandle(hwnd);
                // A handle that belongs to no WinForms control gives null; nothing is created and
                // a later call tries again.
                if (viewer == null)
                    return null;
                m_viewer = viewer;
                // The first callback hands kernel messages to the control's thread; the second
                // asks for a repaint, skipped once the control is disposed.
                m_graphics = AdkNative.CreateGraphicsWindow(
                    delegate(int msg, IntPtr wParam, IntPtr lParam) { post(viewer, msg, wParam, lParam); },
                    delegate { if (!viewer.IsDisposed) viewer.Invalidate(); });
                // Sized to the drawing space last stored by doLayout.
                AdkNative.LayoutGraphicsWindow(m_graphics, m_spaceForDrawingWindow);
                cacheSettings();
            }
            return m_graphics;
        }

        /// <summary>Delivers a message to the viewer's WndProc later, on its thread, as a posted message would be.</summary>
        private static void post(Control viewer, int msg, IntPtr wParam, IntPtr lParam)
        {
            // BeginInvoke needs a created handle, so a message arriving before the handle exists
            // or after disposal is dropped rather than queued.
            if (viewer.IsDisposed || !viewer.IsHandleCreated)
                return;
            viewer.BeginInvoke((MethodInvoker)delegate
            {
                // The handle is read when the delegate runs on the control's thread;
                // WindowTarget.OnMessage feeds the message through the control's window procedure
                // chain.
                Message m = Message.Create(viewer.Handle, msg, wParam, lParam);
                viewer.WindowTarget.OnMessage(ref m);
            });
        }

        private unsafe void disposeUnmanaged()
        {
            if (m_graphics != null)
            {
                AdkNative.DestroyGraphicsWindow(m_graphics);
                // Clearing the pointer after destroying keeps a second call from destroying the
                // same native window again.
                m_graphics = null;
            }
        }

        private void onSettingsChanged(object sender, EventArgs e)
        {
            // Settings are cached again before the repaint, so the repaint that follows reads the
            // new values.
            cacheSettings();
            if (m_viewer != null && !m_viewer.IsDisposed)
                m_viewer.Invalidate();
        }

        public unsafe void Refresh(IntPtr hwnd)
        {
            // Called for its side effect: the graphics window exists afterwards, so m_viewer is
            // set before it is invalidated.
            graphicsChild(hwnd);
            if (m_viewer != null && !m_viewer.IsDisposed)
                m_viewer.Invalidate();
        }

        /// <summary>Rubber bands live in the overlays, which are shown again with the drawing.</summary>
        public void doFocus(IntPtr hwnd, bool gotFocus)
        {
            Refresh(hwnd);
        }

        public unsafe void doLayout(IntPtr hwnd, ref Rectangle bounds, bool fullRedraw)
        {
            // Hover tests and drawing share one rectangle, so both spaces take the new bounds.
            m_spaceForDrawingWindow = bounds;
            m_spaceForSnaps = bounds;
            ViewGraphicsWindow* graph = graphicsChild(hwnd);
            if (graph != null)
                AdkNative.LayoutGraphicsWindow(graph, bounds);
            // Without fullRedraw only the layout changes; the control is not invalidated here.
            if (fullRedraw)
                Refresh(hwnd);
        }

        /// <summary>Within the snap space the viewer hears a hover (WM_USER+2); on leaving it, a pause.</summary>
        public unsafe void doMouseMove(IntPtr hwnd, MouseEventArgs e)
        {
            // Moving out of the snap space is treated as a mouse leave, even while the pointer is
            // still over the control.
            if (!m_spaceForSnaps.Contains(e.X, e.Y))
            {
                doMouseLeave(hwnd);
                return;
            }
            ViewGraphicsWindow* graph = graphicsChild(hwnd);
            if (graph != null)
            {
                m_ouseWithinSnapSpace = true;
                AdkNative.HoverGraphicsWindow(graph, e.X, e.Y, (int)e.Button);
            }
        }

        /// <summary>Paints the drawing space: white, the window's primitives through the view, then the overlays.</summary>
        public unsafe void doPaint(Control viewer, Graphics graphics, bool designMode)
        {
            Rectangle space = m_spaceForDrawingWindow;
            // The fill always runs, so a design-mode viewer or one with no window shows blank
            // white.
            graphics.FillRectangle(Brushes.White, space);
            if (!designMode && m_dataSource != null && !m_dataSource.IsDeleted)
            {
                // The fitted view, so the drawing keeps the proportions of the space it fills.
                View view = GetView(viewer.Handle);
                RectangleF viewport = space;
                // State and clip are restored before the overlays are composed, so overlays are
                // not clipped to the drawing space.
                System.Drawing.Drawing2D.GraphicsState state = graphics.Save();
                graphics.SetClip(space);
                drawWindow(m_dataSource, view, graphics, viewport, m_settings.LineWidth);
                drawExtraData(view, graphics, viewport);
                graphics.Restore(state);
            }
            ViewGraphicsWindow* graph = graphicsChild(viewer.Handle);
            if (graph != null)
                AdkNative.ComposeOverlays(graph, graphics);
        }

        /// <summary>
        /// Each model point the kernel supplies is projected through toDisplay and its depth is
        /// dropped; Mono colour mode is passed on as a flag.
        /// </summary>
        internal static unsafe void drawWindow(AdkWindow window, View view, Graphics graphics, RectangleF viewport, float lineWidth)
        {
            using (DocInterlock l = new DocInterlock(window.m_document, false, false))
                AdkNative.DrawWindow(l.adkDoc(), window.m_rec, graphics, delegate(double x, double y, double z)
                {
                    Point d = toDisplay(view, viewport, new Point(x, y, z));
                    return new PointF((float)d.X, (float)d.Y);
                }, view.ColorMode == ColorMode.Mono, lineWidth);
        }

        /// <summary>The extra data's primitives over the drawing, in its presentation's colour (red when unset), unless invisible.</summary>
        private unsafe void drawExtraData(View view, Graphics graphics, RectangleF viewport)
        {
            ViewerPresentation presentation = m_extraDataPresentation;
            if (m_extraData == null || (presentation != null && presentation.Status == PhaseStatus.Invisible))
                return;
            ColorDefinition c = presentation == null ? ColorDefinition.Unset : presentation.ColorDefinition;
            // Record numbers are gathered before the document interlock is taken.
            var prims = new System.Collections.Generic.List<ulong>();
            foreach (Primitive prim in m_extraData.GetPrimitives<Primitive>())
                prims.Add(((IDocObject)prim).Rec);
            // Indexed colours have no ARGB here, so they fall back to red like an unset one; the
            // pen is 2 pixels wide.
            using (Pen pen = new Pen(c.IsUnset || c.IsIndex ? Color.Red : Color.FromArgb(c.Argb), 2))
            using (DocInterlock l = new DocInterlock(m_dataSource.m_document, false, false))
                foreach (ulong prim in prims)
                    AdkNative.DrawPrimitive(l.adkDoc(), prim, graphics, delegate(double x, double y, double z)
                    {
                        Point d = toDisplay(view, viewport, new Point(x, y, z));
                        return new PointF((float)d.X, (float)d.Y);
                    }, pen);
        }

        /// <summary>Shows the window from its default saved view; with none, from a view fitting its extent.</summary>
        public void SetWindow(IntPtr hwnd, Window window)
        {
            AdkWindow w = (AdkWindow)window;
            // A selection is tied to one document, so it is disposed when the new window is null,
            // no window was set, or the document differs; a window of the same document keeps it.
            if (m_extraData != null && (w == null || m_dataSource == null || w.m_document != m_dataSource.m_document))
            {
                ((IDisposable)m_extraData).Dispose();
                m_extraData = null;
            }
            m_dataSource = w;
            // Reset first, so a null window, or one with no saved view and a degenerate extent,
            // shows the default view.
            m_view = default(View);
            if (w != null)
            {
                SavedView saved = w.DefaultSavedView;
                if (saved != null)
                    m_view = saved.View;
                else if (!w.Extent.IsDegenerate)
                    m_view.SetExtentToFit(w.Extent);
            }
            Refresh(hwnd);
        }

        /// <summary>The view shown: the view put, widened or heightened to the drawing space's proportions.</summary>
        public View GetView(IntPtr hwnd)
        {
            Rectangle space = m_spaceForDrawingWindow;
            // With no window set, the stored view is returned unchanged.
            return m_dataSource == null ? m_view : fitted(m_view, space.Width, space.Height);
        }

        /// <summary>The view widened or heightened to the proportions of a width and height.</summary>
        internal static View fitted(View view, double width, double height)
        {
            // A zero or negative size on either side leaves the view as it is, which also avoids
            // dividing by zero.
            if (width <= 0 || height <= 0 || view.Width <= 0 || view.Height <= 0)
                return view;
            double aspect = width / height;
            double ratio = view.Width / view.Height;
            // Proportions equal within a relative 1e-9 are left alone, so an already fitted view
            // is not nudged by rounding.
            if (Math.Abs(ratio / aspect - 1) < 1e-9)
                return view;
            // Only one side grows and neither shrinks, so all of the view that was put stays
            // visible. Example: a 100 by 100 view in a 200 by 100 space has ratio 1, below aspect
            // 2, so its width becomes 200.
            if (ratio < aspect)
                view.Width = view.Height * aspect;
            else
                view.Height = view.Width / aspect;
            return view;
        }

        public void PutView(IntPtr hwnd, View view)
        {
            m_view = view;
            Refresh(hwnd);
        }

        public RectangleF Viewport(IntPtr hwnd)
        {
            return m_spaceForDrawingWindow;
        }

        public Point ModelToDisplay(IntPtr hwnd, ref Point modelPoint)
        {
            return toDisplay(GetView(hwnd), Viewport(hwnd), modelPoint);
        }

        public Point DisplayToModel(IntPtr hwnd, ref Point displayPoint)
        {
            return toModel(GetView(hwnd), Viewport(hwnd), displayPoint);
        }

        /// <summary>The model point under a client pixel of the viewer.</summary>
        public Point parentMouseDown(IntPtr hwnd, int x, int y)
        {
            return toModel(GetView(hwnd), Viewport(hwnd), new Point(x, y, 0));
        }

        /// <summary>
        /// A model point on the viewport: its view-plane point taken along the view's rotated width
        /// and height, the view's rectangle filling the viewport (y down); z is the view-plane depth.
        /// </summary>
        internal static Point toDisplay(View view, RectangleF viewport, Point model)
        {
            Point vp = view.ToViewPlane(model);
            double c = Math.Cos(view.Rotation), s = Math.Sin(view.Rotation);
            double dx = vp.X - view.Center.X, dy = vp.Y - view.Center.Y;
            // Rotates the offset from the centre by minus the view rotation, giving coordinates
            // along the view's width (u) and height (v).
            double u = dx * c + dy * s, v = -dx * s + dy * c;
            // Example: viewport at 0,0 and 200 by 100, view 200 by 100 centred on the origin,
            // rotation 0, view-plane point (50, 25). Then u is 50 and v is 25, giving x = 200 ×
            // 0.75 = 150 and y = 100 × 0.25 = 25, with v subtracted so y runs down.
            return new Point(viewport.Left + viewport.Width * (0.5 + u / view.Width),
                viewport.Top + viewport.Height * (0.5 - v / view.Height), vp.Z);
        }

        /// <summary>
        /// Inverse of toDisplay: pixels back to u and v, rotated by plus the view rotation about
        /// the centre, then lifted to model space with the display z as view-plane depth. The pixel
        /// (150, 25) from the toDisplay example gives back (50, 25).
        /// </summary>
        internal static Point toModel(View view, RectangleF viewport, Point display)
        {
            double u = ((display.X - viewport.Left) / viewport.Width - 0.5) * view.Width;
            double v = (0.5 - (display.Y - viewport.Top) / viewport.Height) * view.Height;
            double c = Math.Cos(view.Rotation), s = Math.Sin(view.Rotation);
            return view.ToModel(new Point(view.Center.X + u * c - v * s, view.Center.Y + u * s + v * c, display.Z));
        }

        /// <summary>The selection drawn as extra data, made empty for the window's document on first need.</summary>
        public Dravarel.Adk.Selection GetExtraData(IntPtr hwnd)
        {
            // A selection is only made while a window is set; with none this returns null, because
            // SetWindow disposes the old selection.
            if (m_extraData == null && m_dataSource != null)
                m_extraData = new Dravarel.Adk.Selection(m_dataSource.Document);
            return m_extraData;
        }

        public ViewerPresentation GetExtraDataPresentation(IntPtr hwnd)
        {
            // Made on first request for this handle and never after disposal, when null can be
            // returned.
            if (m_extraDataPresentation == null && !m_disposed)
                m_extraDataPresentation = new ViewerPresentation(hwnd);
            return m_extraDataPresentation;
        }

        /// <summary>
        /// Zoom runs on a log scale from 8 times the window's extent (0) to 1/4096 of it (1): the
        /// pointer is where the view's width stands, the slide where the whole extent fits.
        /// </summary>
        public static void GetZoomPointers(View view, Window window, ref double zoomPointer, ref double curSlide)
        {
            double size = extentSize(window);
            // Example with an extent size of 1000: a view width of 8000 gives log 1 = 0, and a
            // width of 1000/4096 gives log 32768 / log 32768 = 1.
            zoomPointer = Math.Log(8 * size / view.Width) / Math.Log(8 * 4096);
            // Fixed at log 8 / log 32768 = 3/15 = 0.2, the pointer at which the view width equals
            // the extent size.
            curSlide = Math.Log(8.0) / Math.Log(8 * 4096);
        }

        public static View TrackZoomPointer(View startView, Window window, double zoomPointer)
        {
            // Inverse of the pointer formula: pointer 0.2 gives 8 × size × 32768^-0.2 = 8 × size /
            // 8 = size.
            double width = 8 * extentSize(window) * Math.Pow(8 * 4096, -zoomPointer);
            View view = startView;
            // Height is scaled by the same factor before Width changes, so the view keeps its
            // proportions.
            view.Height = startView.Height * width / startView.Width;
            view.Width = width;
            return view;
        }

        static double extentSize(Window window)
        {
            Extent e = window.Extent;
            // Uses the larger of the x and y spans; a degenerate or zero extent falls back to 1000
            // so the logarithms stay finite.
            double size = e.IsDegenerate ? 0 : Math.Max(e.Hi.X - e.Lo.X, e.Hi.Y - e.Lo.Y);
            return size > 0 ? size : 1000.0;
        }
    }
}

namespace Dravarel.AdkImp
{
    /// <summary>An overlay of a viewer: its pixels are the viewer's client pixels, as the viewer's display points are.</summary>
    public partial class ViewerOverlay
    {
        public override Window Window { get { return viewerImp.Window; } }

        /// <summary>
        /// The fitted view, the same one the viewer paints with, so overlay drawing lines up with
        /// the drawing.
        /// </summary>
        public override View View { get { return viewerImp.GetView(viewer.Handle); } }

        public override RectangleF Viewport { get { return viewerImp.Viewport(viewer.Handle); } }

        public override Point ToDisplay(Point modelPoint) { return viewerImp.ModelToDisplay(viewer.Handle, ref modelPoint); }

        public override Point ToModel(Point displayPoint) { return viewerImp.DisplayToModel(viewer.Handle, ref displayPoint); }

        /// <summary>Shows the overlay at once: the viewer paints, and its drawing is flushed to the screen, before this returns.</summary>
        public override void Render()
        {
            base.Render();
            if (viewer.IsDisposed)
                return;
            // Update paints pending invalid areas at once; the flush then pushes queued GDI+
            // drawing out before the method returns.
            viewer.Update();
            using (Graphics g = viewer.CreateGraphics())
                g.Flush(System.Drawing.Drawing2D.FlushIntention.Sync);
        }

        public override void Draw(Polyline polyline, Pen pen)
        {
            var points = new System.Collections.Generic.List<PointF>();
            foreach (Point p in polyline.Points)
            {
                Point d = ToDisplay(p);
                points.Add(new PointF((float)d.X, (float)d.Y));
            }
            // DrawLines needs at least two points, so an empty or one-point polyline draws
            // nothing.
            if (points.Count > 1)
                Graphics.DrawLines(pen, points.ToArray());
        }

        public override void Draw(Primitive primitive, DrawMode drawMode, Obj parent, Transformation transform)
        {
            IDocObject rec = (IDocObject)primitive;
            using (Pen pen = penOf(drawMode))
                drawRecords(rec.AdkDocument, new[] { rec.Rec }, pen, transform);
        }

        public override unsafe void Draw(Obj obj, DrawMode drawMode, ILayerLike parent, Transformation transform)
        {
            IDocObject rec = (IDocObject)obj;
            using (Pen pen = penOf(drawMode))
            using (DocInterlock l = new DocInterlock(rec.AdkDocument, false, false))
                drawRecords(rec.AdkDocument, AdkNative.Primitives(l.adkDoc(), rec.Rec).ToArray(), pen, transform);
        }

        /// <summary>A hit on a primitive draws the primitive; any other, a small cross at its position.</summary>
        public override void Draw(Hit hit, Pen pen)
        {
            // The primitive test comes first, so a hit carrying both flags draws the primitive,
            // not the cross.
            if ((hit.HitGeometry & HitGeometry.Primitive) == HitGeometry.Primitive)
            {
                IDocObject rec = (IDocObject)hit.Primitive;
                drawRecords(rec.AdkDocument, new[] { rec.Rec }, pen, null);
            }
            else if ((hit.HitGeometry & HitGeometry.Position) == HitGeometry.Position)
            {
                Point d = ToDisplay(hit.Position);
                // Two diagonals 8 pixels across, centred on the hit's display position.
                Graphics.DrawLine(pen, (float)d.X - 4, (float)d.Y - 4, (float)d.X + 4, (float)d.Y + 4);
                Graphics.DrawLine(pen, (float)d.X - 4, (float)d.Y + 4, (float)d.X + 4, (float)d.Y - 4);
            }
        }

        static Pen penOf(DrawMode drawMode)
        {
            ColorDefinition c = drawMode == null ? ColorDefinition.Unset : drawMode.Color;
            // Unset and indexed colours both draw black; only ARGB colours are used as given.
            return new Pen(c.IsUnset || c.IsIndex ? Color.Black : Color.FromArgb(c.Argb));
        }

        private unsafe void drawRecords(AdkDocument document, ulong[] prims, Pen pen, Transformation transform)
        {
            // Lines are read inside the interlock; projecting and drawing happen after it is
            // released.
            var lines = new System.Collections.Generic.List<double[]>();
            using (DocInterlock l = new DocInterlock(document, false, false))
                foreach (ulong prim in prims)
                    lines.AddRange(AdkNative.Lines(l.adkDoc(), prim));
            foreach (double[] line in lines)
            {
                // Each line is a flat array of x, y, z triples; integer division ignores a
                // trailing partial triple.
                var points = new PointF[line.Length / 3];
                for (int i = 0; i < points.Length; i++)
                {
                    Point p = new Point(line[3 * i], line[3 * i + 1], line[3 * i + 2]);
                    // The transform is applied in model space before projection; with null the
                    // points are used as stored.
                    Point d = ToDisplay(transform == null ? p : p * transform);
                    points[i] = new PointF((float)d.X, (float)d.Y);
                }
                if (points.Length > 1)
                    Graphics.DrawLines(pen, points);
            }
        }
    }
}
