using System.Windows.Forms;

using Dravarel.Adk.UI.Advanced;


namespace Dravarel.Adk.UI {
    /// <summary>
    /// Extends <see cref="ICommand"/> by an additional property to resolve ambiguity in the hit result.
    /// </summary>
    /// <typeparam name="ContextType">The type of the additional information needed to resolve ambiguity.</typeparam>
    public interface ICommandWithContext<ContextType> : ICommand {
        ///<summary>
        /// Additional information needed to resolve ambiguity in the snapping result.
        /// </summary>
        ContextType Context {
            // Write-only, so the command receives the context and callers cannot read it back.
            set;
        }
    }
}
