/*
 * Exposes LinestyleName, a read-only string the implementer supplies.
 */
namespace Dravarel.Adk.UI.Context
{
	public interface ILinestyleName
	{
		string LinestyleName { get; }
	}
}
