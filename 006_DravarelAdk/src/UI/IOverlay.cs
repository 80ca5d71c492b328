using System.Drawing;
using System.ComponentModel;

namespace Dravarel.Adk.UI {
    /// <summary>Provides a layer of temporary graphics to be drawn over views of MicroGDS 
    /// windows on screen.
    /// </summary>
    [Description("Provides a layer of temporary graphics to be drawn over views of MicroGDS "
       + "windows on screen.")]
    public interface IOverlay {
        /// <summary> Immediately redisplays whatever overlaying graphics were generated since 
        /// the last call to <see cref="Erase"/>.
        /// </summary>
        void Render();

        /// <summary>
        /// Draws the specified <see cref="Polyline"/> in the specified <see cref="Pen"/>.
        /// </summary>
        void Draw(Polyline polyline, Pen pen);

        /// <summary>
        /// Draws the specified <see cref="Polyline"/> using the specified <see cref="Pen"/> and
        /// <see cref="Transformation"/>.
        /// </summary>
        void Draw(Polyline polyline, Pen pen, Transformation transform);

        /// <summary>
        /// Draws the specified <see cref="Primitive"/> using the specified <see cref="DrawMode"/>.
        /// </summary>
        void Draw(Primitive primitive, DrawMode drawMode);

        /// <summary>
        /// Draws the specified <see cref="Primitive"/> using the specified <see cref="DrawMode"/>
        /// and <see cref="Transformation"/>.
        /// </summary>
        void Draw(Primitive primitive, DrawMode drawMode, Transformation transform);

        /// <summary>
        /// Draws the specified <see cref="Primitive"/> using the specified <see cref="DrawMode"/>,
        /// as if it were contained in the specified <see cref="Obj"/>, and applying
        /// the specified <see cref="Transformation"/>.
        /// </summary>
        void Draw(Primitive primitive, DrawMode drawMode, Obj parent,
            Transformation transform);

        /// <summary>
        /// Draws the specified <see cref="Obj"/> using the specified <see cref="DrawMode"/>.
        /// </summary>
        void Draw(Obj obj, DrawMode drawMode);

        /// <summary>
        /// Draws the specified <see cref="Obj"/> using the specified <see cref="DrawMode"/> and
        /// <see cref="Transformation"/>.
        /// </summary>
        void Draw(Obj obj, DrawMode drawMode, Transformation transform);

        /// <summary>
        /// Draws the specified <see cref="Obj"/> using the specified <see cref="DrawMode"/>,
        /// as if it were contained in the specified <see cref="ILayerLike"/>, and applying
        /// the specified <see cref="Transformation"/>.
        /// </summary>
        void Draw(Obj obj, DrawMode drawMode, ILayerLike parent, Transformation transform);

        /// <summary>
        /// Draws the specified <see cref="Hit"/> using the specified <see cref="Pen"/>.
        /// </summary>
        void Draw(Hit hit, Pen pen);

        /// <summary>
        /// Erases all overlaying moving graphics.
        /// </summary>
        void Erase();

        /// <summary>
        /// Invalidates the overlay.
        /// </summary>
        void Invalidate();

        /// <summary>
        /// Sets the opacity of the overlaying graphics.
        /// </summary>
        /// <param name="opacity">
        /// The opacity of the overlay entity (0 for fully transparent, 1 for opaque).
        /// </param>
        void SetOpacity(double opacity);

        /// <summary>
        /// Invoked when the overlay has been invalidated.
        /// </summary>
        event InvalidOverlaysEventHandler Invalidated;
    }
}
