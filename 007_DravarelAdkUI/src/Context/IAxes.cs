/*
 * Exposes the Axes an implementer supplies, through one read-only property.
 */
namespace Dravarel.Adk.UI.Context
{
	public interface IAxes
	{
		Axes Axes { get; }
	}
}
