namespace Dravarel.Adk.UI.Context
{
	/// <summary>
	/// Supplies the Dravarel.Adk.Obj a command uses from its context.
	/// </summary>
	public interface IObj
	{
		Dravarel.Adk.Obj Obj { get; }
	}
}
