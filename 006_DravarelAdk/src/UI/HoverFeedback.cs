using System;


namespace Dravarel.Adk.UI {
    /// <summary>
    /// The kind of feedback given while hovering.
    /// </summary>
    [Serializable]
    public enum HoverFeedback : int {
        /// <summary>
        /// Levels rise from None at 0 to Full at 3.
        /// </summary>
        None = 0,
        Marker = 1,
        Brief = 2,
        Full = 3
    }
}
