/*
 * Handler signature for events carrying the sender and SnapFailedEventArgs.
 */
namespace Dravarel.Adk.UI{
    public delegate void SnapFailedEventHandler(object sender, SnapFailedEventArgs e);
}
