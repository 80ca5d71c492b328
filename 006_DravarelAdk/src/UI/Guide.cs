using System.ComponentModel;

namespace Dravarel.Adk.UI
{
    /// <summary>
    /// A snap guide or construction line.
    /// 
    /// Guides include snapping targets from the cursor position to the conmstruction line as well as possibly
    /// the actual construction lines itself.
    /// </summary>
    [DefaultProperty("Label")]
    [Description("A snap guide or construction line")]
    public class Guide
    {
        #region Public properties
        /// <summary>
        /// The geometry of the construction line or snap visualisation.
        /// </summary>
        [Description("The geometry of the snap guide or construction line")]
        public Polyline Polyline { get { return polyline; } }

        /// <summary>
        /// Whether the guide is a linear construction line or an infinite line.
        /// 
        /// TRUE for point-to-point guides and guides associated with "real" graphics in
        /// the model. 
        /// 
        /// False for guides which occur in an infinite and previously uncharted direction.
        /// Typically this will be a snap guide between wave and cursor.
        /// </summary>
        [Description("Whether the guide represents a line of indefinite length")]
        public bool HasEnds
        {
            get
            {
                // Real and Other guides are bounded segments. User, Extension and any unlisted
                // source count as infinite lines.
                switch (Source) {
                case GuideSource.Real:
                case GuideSource.Other:
                    return true;
                case GuideSource.User:
                case GuideSource.Extension: 
                // Any GuideSource value added later defaults to infinite here unless it is listed
                // above.
                default: 
                    return false;
                }
            }
        }

        /// <summary>
        /// The category of construction line represented by this guide.
        /// </summary>
        [Description("The category of construction line represented by this guide")]
        public GuideSource Source { get { return source; } }

        /// <summary>
        /// The position from which this guide was derived.
        /// 
        /// This might be a model snap position, the point from where a user elected to
        /// add construction lines, the point where they snapped to the model relative
        /// to, or the centroid of a polyline from where an infinite construction line 
        /// has been extended.
        /// </summary>
        [Description("The position from which this guide was derived")]
        public Point WavePosition { get { return wavePosition; } }
        #endregion
        #region Private and Protected Members
        private Polyline polyline;
        private GuideSource source;
        private Point wavePosition;
        #endregion

        /// <summary>
        /// Creates a guide of the given category, geometry and origin.
        /// </summary>
        public Guide(GuideSource source, Polyline polyline, Point wavePosition)
        {
            this.source = source;
            this.polyline = polyline;
            this.wavePosition = wavePosition;
        }
    }
}
