/*
 * Gives read-only access to the Document an implementer holds.
 */
namespace Dravarel.Adk.UI.Context
{
	public interface IDocument
	{
		Document Document { get; }
	}
}
