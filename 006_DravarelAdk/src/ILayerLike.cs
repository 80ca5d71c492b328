using Dravarel.Adk;

namespace Dravarel.Adk
{
	/// <summary>
	/// LayerLike entities are Layers and Assemblies.
	/// </summary>
	public interface ILayerLike
		: IAttributed, IObjSet
	{
		// 1.
		Extent Extent { get; }

		// 2.
		Layer Layer { get; }

		// 3.
		ObjCollection Objs { get; }
	}
}
