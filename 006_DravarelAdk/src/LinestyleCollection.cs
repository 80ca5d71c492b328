/*
 * Presents a document's linestyles as a lazy sequence drawn from the Helper's LinestyleEnumerator.
 * Name lookup is passed to the Helper's FindLinestyle.
 */
using System.Collections;
using System.Collections.Generic;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	public class LinestyleCollection : IEnumerable<Linestyle>
	{
		private Document m_document;

		internal LinestyleCollection(Document doc)
		{
			m_document = doc;
		}

		#region IEnumerable Members

		public IEnumerator<Linestyle> GetEnumerator()
		{
			LinestyleEnumerator linestyleEnum = m_document.Helper.LinestyleEnumerator();
			for (Linestyle linestyle = linestyleEnum.Linestyle; linestyle != null; )
			{
				Linestyle m = linestyle;
				// Advances before yielding, so the enumerator already holds the next linestyle
				// when the caller resumes.
				linestyle = linestyleEnum.Next();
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
		/// The lookup uses the Helper rather than a scan of the sequence, and the name is passed on
		/// without a null check.
		/// </summary>
		public Linestyle this[string name]
		{
			get
			{
				return m_document.Helper.FindLinestyle(name);
			}
		}

		#endregion
	}
}
