/*
 * Handler signature for events carrying the sender and SnapEventArgs.
 */
namespace Dravarel.Adk.UI {
    public delegate void SnapEventHandler(object sender, SnapEventArgs e);
}
