namespace Dravarel.Adk.UI.Context
{
	/// <summary>
	/// Supplies the Dravarel.Adk.PlainObj a command uses from its context.
	/// </summary>
	public interface IPlainObj
	{
		Dravarel.Adk.PlainObj PlainObj { get; }
	}
}
