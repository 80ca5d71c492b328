/*
 * Presents a document's materials as a lazy sequence drawn from the Helper's MaterialEnumerator.
 * Name lookup is passed to the Helper's FindMaterial.
 */
using System.Collections;
using System.Collections.Generic;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	public class MaterialCollection : IEnumerable<Material>
	{
		private Document m_document;

		internal MaterialCollection(Document doc)
		{
			m_document = doc;
		}

		#region IEnumerable Members

		public IEnumerator<Material> GetEnumerator()
		{
			MaterialEnumerator materialEnum = m_document.Helper.MaterialEnumerator();
			for (Material material = materialEnum.Material; material != null; )
			{
				Material m = material;
				// Advances before yielding, so the enumerator already holds the next material when
				// the caller resumes.
				material = materialEnum.Next();
				yield return m;
			}
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		#endregion

		#region Indexer Members

		/// <summary>
		/// Lookup goes to the Helper instead of scanning the sequence; the name is passed without a
		/// null check.
		/// </summary>
		public Material this[string name]
		{
			get
			{
				return m_document.Helper.FindMaterial(name);
			}
		}

		#endregion
	}
}
