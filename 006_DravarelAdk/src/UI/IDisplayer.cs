/*
 * Exposes a displayer's window and view, and its read-write display settings.
 */
namespace Dravarel.Adk.UI {
    public interface IDisplayer  {
        Window Window { get; }
        DisplaySettings Settings { get; set; }
        View View { get; }
    }
}
