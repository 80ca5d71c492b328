/*
 * Handler signature for events carrying the sender and InvalidOverlaysEventArgs.
 */
namespace Dravarel.Adk.UI {
    public delegate void InvalidOverlaysEventHandler(object sender, InvalidOverlaysEventArgs e);
}
