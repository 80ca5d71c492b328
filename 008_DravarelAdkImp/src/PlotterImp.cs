/*
 * Static printing helpers for GDI+ output. Draw renders a window into a rectangle of a Graphics by
 * saving its state, clipping to the rectangle, drawing through ViewerImp with a view fitted to the
 * rectangle's size, and restoring the state. PaperOrigin and PaperPage read device capabilities
 * 110 to 113 from the Graphics' device context, build points in device pixels from them, and
 * convert those points into world or page coordinates.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Security;


namespace Dravarel.AdkImp
{
    public class PlotterImp
    {
        /// <summary>
        /// Draws the window through the view, widened to the rectangle's proportions, within the
        /// rectangle (in the Graphics' page units), in hairlines.
        /// </summary>
        public static void Draw(Dravarel.Adk.Window window, Dravarel.Adk.UI.DisplaySettings settings, Dravarel.Adk.View view, Graphics graphics, float left, float top, float width, float height)
        {
            RectangleF viewport = new RectangleF(left, top, width, height);
            // Save and Restore bracket the clip so the caller's Graphics keeps its own clip
            // afterwards.
            global::System.Drawing.Drawing2D.GraphicsState state = graphics.Save();
            graphics.SetClip(viewport);
            ViewerImp.drawWindow((AdkWindow)window, ViewerImp.fitted(view, width, height), graphics, viewport, 0f);
            graphics.Restore(state);
        }

        public static unsafe PointF PaperOrigin(Graphics g)
        {
            // GetHdc locks the Graphics until ReleaseHdc, so both capabilities are read first and
            // the handle is released before TransformPoints, which cannot run while the handle is
            // held.
            DeviceContextHandle* hdc = (DeviceContextHandle*)g.GetHdc().ToPointer();
            int offsetX = Module1.GetDeviceCaps(hdc, 112);
            int offsetY = Module1.GetDeviceCaps(hdc, 113);

            g.ReleaseHdc(new global::System.IntPtr(hdc));
            // The point is the negation of capabilities 112 and 113: values 50 and 40 give device
            // point (-50, -40) before conversion to world coordinates.
            PointF[] ptfa = new PointF[] { new PointF(-offsetX, -offsetY) };
            g.TransformPoints(global::System.Drawing.Drawing2D.CoordinateSpace.World, global::System.Drawing.Drawing2D.CoordinateSpace.Device, ptfa);

            return ptfa[0];
        }

        public static unsafe RectangleF PaperPage(Graphics g)
        {
            DeviceContextHandle* hdc = (DeviceContextHandle*)g.GetHdc().ToPointer();
            int width = Module1.GetDeviceCaps(hdc, 110);
            int height = Module1.GetDeviceCaps(hdc, 111);
            int offsetX = Module1.GetDeviceCaps(hdc, 112);
            int offsetY = Module1.GetDeviceCaps(hdc, 113);

            g.ReleaseHdc(new global::System.IntPtr(hdc));
            // Two device corners: with capabilities 110 to 113 of 5000, 6600, 100 and 120, they
            // are (-100, -120) and (4900, 6480), a 5000 by 6600 span before conversion to page
            // units.
            PointF[] ptfa = new PointF[] {
                new PointF(-offsetX, -offsetY),
                new PointF(width - offsetX, height - offsetY)
            };
            g.TransformPoints(global::System.Drawing.Drawing2D.CoordinateSpace.Page, global::System.Drawing.Drawing2D.CoordinateSpace.Device, ptfa);
            // Width and height are the differences between the converted corners, so the size is
            // expressed in the Graphics' page units.
            return new RectangleF(ptfa[0], new SizeF(ptfa[1].X - ptfa[0].X, ptfa[1].Y - ptfa[0].Y));
        }
    }
}
