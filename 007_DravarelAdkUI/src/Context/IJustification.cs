/*
 * Exposes a Justification value through a single read-only property.
 */
namespace Dravarel.Adk.UI.Context
{
	public interface IJustification
	{
		Justification Justification { get; }
	}
}
