/*
 * Presents a plain object's primitives as a lazy sequence drawn from its IPlainObjHelper
 * PrimitiveEnumHelper. Finding a primitive by link number uses a linear scan.
 */
using System.Collections;
using System.Collections.Generic;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	public class PrimitiveCollection : IEnumerable<Primitive>
	{
		private PlainObj m_parent;

		internal PrimitiveCollection(PlainObj parent)
		{
			m_parent = parent;
		}

		public IEnumerator<Primitive> GetEnumerator()
		{
			// The cast happens only when enumeration starts, so a parent that does not implement
			// IPlainObjHelper fails at the first iteration, not at construction.
			IPlainObjHelper helper = (IPlainObjHelper)m_parent;
			PrimitiveEnumHelper priEnum = helper.PrimitiveEnumHelper();
			for (Primitive pri = priEnum.Primitive; pri != null; )
			{
				Primitive p = pri;
				// Advances before yielding, so the enumerator already holds the next primitive
				// when the caller resumes.
				pri = priEnum.NextPrimitive();
				yield return p;
			}
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		/// <summary>
		/// Scans the primitives in order and returns the first whose LinkNumber matches, or null if
		/// none does; each lookup re-enumerates the parent.
		/// </summary>
		public Primitive this[int linkNumber]
		{
			get
			{
				foreach (Primitive p in this)
					if (p.LinkNumber == linkNumber)
						return p;
				return null;
			}
		}
	}
}
