using System.Collections.Generic;

namespace Dravarel.Adk
{
        /// <summary>
        /// Represents a set of primitives.
        /// </summary>
        public interface IPrimitiveSet
	{
                /// <summary>
                /// Obtains the sequence of the primitives in this set.
                /// </summary>
                /// <returns>The Primitives.</returns>
				IEnumerable<P> GetPrimitives<P>() where P : Primitive;
	};
}
