using System;
using System.Drawing;
using Dravarel.Adk.UI.Advanced;

namespace Dravarel.Adk.UI {
    /// <summary>
    /// Defines a view into a MicroGDS window.
    /// </summary>
    public interface IViewer : IDisplayer {
        /// <summary>Represents a non-model class of overlays drawn over the main viewing
        /// area of a displayer.
        /// </summary>
        ViewerOverlayCollection Overlays { get; }

        /// <summary>
        /// Rectangle occupied on screen by the screen representation of the view.
        /// </summary>
        RectangleF Viewport { get; }

        /// <summary>
        /// Extra data is given as a selection with a presentation for drawing it.
        /// </summary>
        Selection ExtraData { get; }
        Presentation ExtraDataPresentation { get; }

        event ViewChangedEventHandler ViewChanged;
        event EventHandler WindowChanged;

        Gesture CreateGesture();
        void SetView(View view);

        /// <summary>
        /// ToDisplay and ToModel convert between model and display coordinates in opposite
        /// directions.
        /// </summary>
        Point ToDisplay(Point modelPoint);
        Point ToModel(Point displayPoint);
    }
}
