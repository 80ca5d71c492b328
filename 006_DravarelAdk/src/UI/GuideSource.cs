using System.ComponentModel;


namespace Dravarel.Adk.UI {
    /// <summary>
    /// The nature of the graphics stored in a snap guide
    /// </summary>
    [Description("The nature of the graphics stored in a snap guide")]
    public enum GuideSource : byte {
        /// <summary>
        /// The guide is defined by a physical primitive, or several of them in joined
        /// sequence, in the layout database.
        /// </summary>
        Real,

        /// <summary>
        /// The guide is defined by a user-supplied sequence of segments.
        /// </summary>
        User,

        /// <summary>
        /// The guide is at a specified offset
        /// from an underlying guide.
        /// </summary>
        Parallel,

        /// <summary>
        /// The guide is an indefinite extension
        /// beyond a starting point of an underlying guide.
        /// </summary>
        Extension,

        /// <summary>
        /// The guide is defined by some other mechanism.
        /// </summary>
        Other,
        // Further names used by 007.
        Snapper = Real,
        ProvisionalSegment = User,
        ParallelSegment = Parallel,
        ExtendedSegment = Extension,
        ConstructableAngle = Other
    };
}
