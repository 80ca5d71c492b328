/*
 * Exposes the Selection an implementer supplies, through one read-only property.
 */
namespace Dravarel.Adk.UI.Context
{
	public interface ISelection
	{
		Selection Selection { get; }
	}
}
