/*
 * Declares the internal handler signature for events carrying FullHoverSnapEventArgs.
 */
namespace Dravarel.Adk.UI
{
	internal delegate void FullHoverSnapEventHandler(object sender, FullHoverSnapEventArgs e);
}
