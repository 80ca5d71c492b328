using System;
using Dravarel.Adk.UI.Advanced;


namespace Dravarel.Adk.UI {
    /// <summary>
    /// Forbid is 0, so a default value forbids the snap.
    /// </summary>
    [Serializable]
    public enum TNSnap {
        /// <summary>The snap is not allowed.</summary>
        Forbid,

        /// <summary>
        /// The add-in handles the snap itself.
        /// </summary>             
        ApplicationHandled,

        /// <summary>
        /// The snapper handles the snap.
        /// </summary>
        SnapperHandled,
        // Further names used by 007.
        None = Forbid,
        AnySurface = SnapperHandled
    }
}
