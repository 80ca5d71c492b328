using System.ComponentModel;

namespace Dravarel.Adk.UI {
    /// <summary>Represents the method which handles the HoverFeedback event.
    /// </summary>
    [Description("Represents the method which handles the HoverFeedback event.")]
    public delegate void HoverFeedbackEventHandler(object sender, HoverFeedbackEventArgs e);
}
