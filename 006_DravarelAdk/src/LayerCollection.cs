/*
 * Presents a document's layers as an enumerable sequence. It pulls them lazily from the Helper's
 * LayerEnumerator and finds a layer by link number with a linear scan.
 */
using System.Collections;
using System.Collections.Generic;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	public class LayerCollection : IEnumerable<Layer>
	{
		private Document m_parent;

		internal LayerCollection(Document parent)
		{
			m_parent = parent;
		}

		public IEnumerator<Layer> GetEnumerator()
		{
			LayerEnumerator layEnum = m_parent.Helper.LayerEnumerator();
			for (Layer lay = layEnum.Layer; lay != null; )
			{
				Layer l = lay;
				// Advances before yielding, so the enumerator already holds the following layer
				// when the caller resumes.
				lay = layEnum.NextLayer();
				yield return l;
			}
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		/// <summary>
		/// Scans the layers in order and returns the first whose LinkNumber matches, or null if
		/// none does; each lookup re-enumerates the document.
		/// </summary>
		public Layer this[int linkNumber]
		{
			get
			{
				foreach (Layer l in this)
					if (l.LinkNumber == linkNumber)
						return l;
				return null;
			}
		}
	}
}
