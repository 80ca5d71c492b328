using System.Collections;
using System.Collections.Generic;

namespace Dravarel.Adk
{
	/// <summary>
	/// A layer set can generate a sequence of Layer instances.
	/// They are used for enumerating over layers or walking over large areas of geometry.
	/// </summary>
	public interface ILayerSet : IObjSet
	{
		/// <summary>
		/// Obtains an enumeration of all the Layers in this Layerset.
		/// </summary>
		/// <returns>The Layers, in sequence.</returns>
		IEnumerable<Layer> GetLayers();
	}
}
