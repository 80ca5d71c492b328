using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using Dravarel.Adk.UI.Advanced;

namespace Dravarel.Adk.UI {
    /// <summary>
    /// Represents settings that can be changed at runtime and that are specific to an instance of <see cref="ISnapHandler"/>.
    /// </summary>
    public interface ISnapperSettings {
        /// <summary>Specifies whether snapping to the axes is allowed.</summary>
        bool AllowAxesSnap { get; }

        /// <summary>
        /// Normal and tangent snaps can each be forbidden, handled by the add-in, or handled by the
        /// snapper.
        /// </summary>
        TNSnap AllowNormalSnap { get; }

        TNSnap AllowTangentSnap { get; }

        /// <summary>The cursor to be shown during snapping.</summary>
        Cursor Cursor { get; }

        /// <summary>The combination of Shift/Ctrl/Alt to cycle through the snap hittest candidates.</summary>
        Keys CycleKeyData { get; }

        /// <summary>Whether the points are being snapped to a grid.
        /// </summary>
        bool GridOn { get; }

        /// <summary>The X and Y spacing of the snap grid.</summary>
        [Description("The X and Y spacing of the snap grid.")]
        [Category("Behavior")]
        Vector GridSpacing { get; }

        /// <summary>The kinds of geometry the snapper is allowed to snap to.</summary>
        HitGeometry HitGeometry { get; }

        /// <summary>
        /// Kept as a string, unlike the enum-based hit filters.
        /// </summary>
        string HitInclusionList { get; }

        /// <summary>Specifies whether snapping is restricted to objects in an editable class.
        /// </summary>
        SnapEditable HitOnlyEditable { get; }

        /// <summary>If true, snapping is restricted to objects that are not hidden.
        /// </summary>
        bool ObserveHiddenLine { get; }

        /// <summary>
        /// The prompt that you wish to display.
        /// </summary>
        string Prompt { get; }

        /// <summary>The reference axes.
        /// </summary>
        Axes ReferenceAxes { get; }

        /// <summary>The reference point.</summary>
        Point ReferencePoint { get; }

        /// <summary>The snap radius.</summary>
        double SnapRadius { get; }
    }
}
