/*
 * Declares an internal handler that takes only SnapFailedEventArgs, with no sender argument.
 */
namespace Dravarel.Adk.UI
{
	internal delegate void HoverSnapFailedHandler(SnapFailedEventArgs e);
}
