/*
 * Exposes LightstyleName, a read-only string the implementer supplies.
 */
namespace Dravarel.Adk.UI.Context
{
	public interface ILightstyleName
	{
		string LightstyleName { get; }
	}
}
