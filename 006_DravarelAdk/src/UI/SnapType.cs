namespace Dravarel.Adk.UI {
    /// <summary>
    /// Indicates how the snap point was derived.
    /// </summary>
    public enum SnapType : byte {
        /// <summary>
        /// Indicates that the snap point is not derived from any previous point.
        /// </summary>
        Fixed,

        /// <summary>
        /// Indicates that the snap point is derived from a line.
        /// </summary>
        Line,

        /// <summary>
        /// Indicates that the snap point is derived from a face.
        /// </summary>
        Face,

        /// <summary>
        /// Indicates that the snap point is derived from a normal.
        /// </summary>
        Normal,

        /// <summary>
        /// Indicates that the snap point is derived from a tangent.
        /// </summary>
        Tangent,
        // Further name used by 003.
        Vector = Line
    };
}
