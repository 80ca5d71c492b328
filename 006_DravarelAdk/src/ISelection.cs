/*
 * Declares selections as obj sets, adding no members beyond IObjSet.
 */
namespace Dravarel.Adk
{
	public interface ISelection :
		IObjSet
	{
	}
}
