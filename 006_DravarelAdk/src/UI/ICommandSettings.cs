using Dravarel.Adk.UI.Advanced;

namespace Dravarel.Adk.UI {
    ///<summary>
    /// Represents settings that can be changed at runtime and that are specific to an instance of <see cref="ICommand"/>.
    /// </summary>
    public interface ICommandSettings : ISnapperSettings {
        ///<summary>
        /// The appropriate feedback while hovering.
        /// </summary>
        HoverFeedback HoverFeedback { get; }

        ///<summary>
        /// Whether double clicks are handled in the standard way.
        /// </summary>
        bool StandardDoubleClick { get; }

        ///<summary>
        /// The point tracing starts from, or null.
        /// </summary>
        Point? TraceFrom { get; }

        ///<summary>
        /// Specifies what kind of tracing will take place: none, or single or multiple points.
        /// </summary>
        Tracing Tracing { get; }
    }
}
