/*
 * Handler signature for events carrying the sender and ViewChangedEventArgs.
 */
namespace Dravarel.Adk.UI {
    public delegate void ViewChangedEventHandler(object sender, ViewChangedEventArgs e);
}
