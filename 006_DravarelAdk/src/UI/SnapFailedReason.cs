namespace Dravarel.Adk.UI {
    /// <summary>
    /// The reason a snap has failed.
    /// </summary>
    public enum SnapFailedReason : int {
        /// <summary>
        /// Codes are fixed integers and should keep their numbering.
        /// </summary>
        NothingFound = 0,
        NoCenterOfStraightLine = 1,
        NoSuitableLineEnd = 2,
        NoClosedPrimitive = 3,
        CannotConstructNormal = 4,
        CannotConstructTangent = 5,
        // Further name used by 007.
        NoSnappableClosedPrimitive = NoClosedPrimitive
    }
}
