using System;
using System.Drawing;
using System.ComponentModel;

namespace Dravarel.Adk.UI
{
    /// <summary>
    /// A foreground graphics surface used to display realtime graphical feedback of the MicroGDS window.
    /// </summary>
    /// <remarks>
    /// Overlays are transparent. It is generally expected that the display will be refreshed from
    /// the drawing contents of the overlay above the opaque graphic data.
    /// 
    /// The displayed contents of an overlay are a projection of the underlying MicroGDS window(s).
    /// An overlay is defined to have a certain window and view applications which must be kept up
    /// to date with that window.
    /// </remarks>
    [DefaultProperty("Window")]
    [DefaultEvent("Invalidated")]
    [Description("One layer of temporary graphics drawn in front of a viewer")]
    public abstract class Overlay : IOverlay, IDisplayer, IDisposable
    {
        #region Public Properties

        /// <summary>
        /// The graphics surface for drawing onto the overlay.
        /// </summary>
        /// <value>The graphics object used to draw the overlay.</value>  
        /// <remarks><para>Drawing will not always be visible until the viewer's Project method is called.</para>
        /// <para>Anti-aliased drawing, not needed for Overlay drawing and superfluous to the window graphics,
        /// may need to be managed from user code.</para></remarks>
        [Category("Behavior")]
        [Description("For writing graphics to the overlay")]
        public abstract System.Drawing.Graphics Graphics { get; }

        /// <summary>
        /// The opacity for this overlay.
        /// </summary>
        /// <value>Opacity for this overlay.</value>
        [Category("Appearance")]
        [Description("The opacity (transparency) of the overlay")]
        public abstract double Opacity { get; set; }
        #endregion
        #region Public Member Functions
        /// <summary>
        /// Applies the window's filters and settings to all the overlay's graphics.
        /// </summary>
        /// <remarks>
        /// This method is used for windowing systems requiring explicit rendering calls; e.g. GtkSharp.
        /// Not typically called for auto-updating graphics subsystems. Drawing of background graphics
        /// might not be correctly initialized until this method is called.
        /// </remarks>
        public abstract void Render();

        /// <summary>
        /// Draws a GDI+ polyline using the current document view.
        /// </summary>
        /// <param name="polyline">A line which will be displayed translated into document space.</param>
        /// <param name="pen">A GDI+ pen to draw the line with.</param>
        /// <remarks>GDI+ graphics must be rendered by the client.</remarks>
        public abstract void Draw(Polyline polyline, Pen pen);

        /// <summary>
        /// Draws a GDI+ polyline using the current document view
        /// </summary>
        /// <param name="polyline">A line which will be displayed translated into document space.</param>
        /// <param name="pen">A GDI+ pen to draw the line with.</param>
        /// <param name="transform">A transform to be preconcatenated onto the view transform</param>
        /// <remarks>This method assigns a temporary transformation to the graphics, calls
        /// {@link #draw(Dravarel.Adk.UI.Polyline, Pen) draw} then restores the transformation</remarks>
        /// <remarks>GDI+ graphics must be rendered by the client.</remarks>
        public abstract void Draw(Polyline polyline, Pen pen, Transformation transform);

        /// <summary>
        /// Draws in document space using the current document view.
        /// </summary>
        /// <param name="primitive">The MicroGDS graphics data to draw.</param>
        /// <param name="drawMode">The paintwork style with which to draw it.</param>
        public abstract void Draw(Primitive primitive, DrawMode drawMode);

        /// <summary>
        /// Draws in document space using the current document view
        /// </summary>
        /// <param name="primitive">The MicroGDS graphics data to draw.</param>
        /// <param name="drawMode">The paintwork style with which to draw it.</param>
        /// <param name="transform">A transform to be preconcatenated onto the document transform.</param>
        public abstract void Draw(Primitive primitive, DrawMode drawMode, Transformation transform);

        /// <summary>
        /// Draws in document space using the current document view
        /// </summary>
        /// <param name="primitive">The MicroGDS graphics data to draw.</param>
        /// <param name="drawMode">The paintwork style with which to draw it.</param>
        /// <param name="parent">The parent Obj. This may be required for styling</param>
        /// <param name="transform">A transform to be preconcatenated onto the document transform.</param>
        /// <remarks>
        /// This method assigns a temporary transformation to the graphics, calls
        /// {@link #draw(Primitive,PointerManipulator.DrawMode) draw}
        /// then restores the transformation
        /// </remarks>
        public abstract void Draw(Primitive primitive, DrawMode drawMode, Obj parent, Transformation transform);

        /// <summary>
        /// Draws in document space using the current document view
        /// </summary>
        /// <param name="obj">The tree of MicroGDS graphics primitives to render into the overlay.</param>
        /// <param name="drawMode">The paintwork style with which to draw it.</param>
        public abstract void Draw(Obj obj, DrawMode drawMode);

        /// <summary>
        /// Draws in document space using the current document view
        /// </summary>
        /// <param name="obj">The tree of MicroGDS graphics primitives to render into the overlay.</param>
        /// <param name="drawMode">The paintwork style with which to draw it.</param>
        /// <param name="transform">A transform to be preconcatenated onto the document transform.</param>
        public abstract void Draw(Obj obj, DrawMode drawMode, Transformation transform);

        /// <summary>
        /// Draws in document space using the current document view
        /// </summary>
        /// <param name="obj">The tree of MicroGDS graphics primitives to render into the overlay.</param>
        /// <param name="drawMode">The paintwork style with which to draw it.</param>
        /// <param name="parent">
        /// The layer which this object is assumed to be part of.
        /// This may need to be specified to provide a container style for attribute application.
        /// </param>
        /// <param name="transform">A transform to be preconcatenated onto the document transform.</param>
        /// <remarks>
        /// This method assigns a temporary transformation to the graphics, calls
        /// {@link #draw(Dravarel.Adk.UI.Obj,PointerManipulator.DrawMode) draw}
        /// then restores the transformations.
        /// </remarks>
        public abstract void Draw(Obj obj, DrawMode drawMode, ILayerLike parent, Transformation transform);

        /// <summary>
        /// Draws in document space using the current document view
        /// </summary>
        /// <param name="hit">The model geometry to draw.</param>
        /// <param name="pen">The pen to draw it with.</param>
        /// <remarks>Use this method to add graphic feedback for interactive gestures.</remarks>
        public abstract void Draw(Hit hit, Pen pen);

        /// <summary>
        /// Erase all graphics in the draw surface and render black/white.
        /// </summary>
        public abstract void Erase();

        /// <summary>
        /// Set the overlay as invalid; the client is expected to act to fix it.
        /// </summary>
        public abstract void Invalidate();
        #endregion
        #region Events
        /// <summary>
        /// Raised when this overlay needs to have its graphics redrawn.
        /// </summary>
        /// <remarks>
        /// Sent if Invalidate is called or if for automatically displayed overlays if needed to update graphics.
        /// </remarks>
        [Category("Behavior")]
        [Description("Raised when this overlay needs to have its graphics drawn")]
        public abstract event InvalidOverlaysEventHandler Invalidated;
        #endregion
        #region Public Properties

        /// <summary>
        /// The MicroGDS Window to be displayed.
        /// </summary>
        /// <value>The MicroGDS window that this overlay projects.</value>
        [Category("Data")]
        [Description("The MicroGDS window to be displayed")]
        public abstract Window Window { get; }

        /// <summary>
        /// Settings for window-to-display transformation.
        /// </summary>
        /// <value><see cref="Dravarel.Adk.UI.DisplaySettings">Modifiers</see> that can be applied to
        /// the look of the graphics in the overlay.</value>
        [Category("Appearance")]
        [Description("The display settings to apply")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public abstract DisplaySettings Settings { get; set; }

        /// <summary>
        /// The current view onto the document's coordinate space.
        /// </summary>
        /// <value>{@link Dravarel.Adk.UI.View View}, making the drawn window visible.</value>
        [Category("Data")]
        [Description("The current View applied to the drawing window")]
        public abstract View View { get; }

        /// <summary>
        /// A rectangle in device coordinate space that the view is projected onto.
        /// </summary>
        [Category("Layout")]
        [Description("A rectangle in screen space within which the View is drawn")]
        public abstract RectangleF Viewport { get; }

        /// <summary>
        /// Transforms from modelspace to devicespace.
        /// </summary>
        /// <param name="modelPoint">The point to transform.</param>
        /// <returns>The point in display space.</returns>
        public abstract Point ToDisplay(Point modelPoint);

        /// <summary>
        /// Transforms from devicespace to modelspace.
        /// </summary>
        /// <param name="displayPoint">The point to transform.</param>
        /// <returns>The point in model space.</returns>
        public abstract Point ToModel(Point displayPoint);

        /// <summary>
        /// Releases all resources used by this Overlay.
        /// </summary>
        /// <remarks>
        /// Automatic Viewer overlays may need to be removed explicitly even after this method is called.
        /// </remarks>
        /// <see cref="Dravarel.Adk.UI.Viewer.Overlays">Dravarel.Adk.UI.Viewer.Overlays</see>.
        public abstract void Dispose();
        #endregion
        #region Events

        /// <summary>
        /// Called when the overlay is disposed.
        /// </summary>
        [Category("Action")]
        [Description("Allows the Dispose method to be monitored")]
        public abstract event EventHandler Disposed;
        #endregion
        #region IOverlay Members
        /// <summary>
        /// The explicit interface call goes through the abstract Opacity setter, so a subclass's
        /// own setter logic always applies.
        /// </summary>
        void IOverlay.SetOpacity(double opacity)
        {
            Opacity = opacity;
        }
        #endregion
    }
}
