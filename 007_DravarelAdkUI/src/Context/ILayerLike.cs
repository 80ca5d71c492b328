namespace Dravarel.Adk.UI.Context
{
	/// <summary>
	/// Supplies the Dravarel.Adk.ILayerLike a command uses from its context.
	/// </summary>
	public interface ILayerLike
	{
		Dravarel.Adk.ILayerLike LayerLike { get; }
	}
}
