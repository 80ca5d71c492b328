using System;
using Dravarel.Adk.UI.Advanced;

namespace Dravarel.Adk.UI {

    /// <summary>
    /// Controls the tracing behavior.
    /// </summary>
    public enum Tracing {
        /// <summary>
        /// Tracing is disabled.
        /// </summary>
        None = 0,

        /// <summary>
        /// Only one snap point is traced.
        /// </summary>
        Single = 1,

        /// <summary>
        /// Multiple snap points can be traced.
        /// </summary>
        Multiple = 2,
        // Further names used by 007.
        Off = None,
        UntilDetached = Single,
        Continuous = Multiple
    }
}
