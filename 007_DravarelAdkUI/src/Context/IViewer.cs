namespace Dravarel.Adk.UI.Context
{
	/// <summary>
	/// Supplies the Dravarel.Adk.UI.IViewer a command applies to from its context.
	/// </summary>
	public interface IViewer
	{
		Dravarel.Adk.UI.IViewer Viewer { get; }
	}
}
