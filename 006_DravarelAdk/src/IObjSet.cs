using System.Collections.Generic;

namespace Dravarel.Adk
{
        /// <summary>
        /// Represents a set of objs. Obj sets are implemented by layers and assemblies.
        /// </summary>
	public interface IObjSet : IPrimitiveSet
	{
        /// <summary>
        /// Obtains a sequence of the Objs in this collection.
        /// </summary>
        /// <returns>The Objs.</returns>
        IEnumerable<O> GetObjs<O>() where O : Obj;
	};
}
