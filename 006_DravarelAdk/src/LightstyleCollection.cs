/*
 * Presents a document's lightstyles as a lazy sequence drawn from the Helper's
 * LightstyleEnumerator. Name lookup is passed to the Helper's FindLightstyle.
 */
using System.Collections;
using System.Collections.Generic;
using Dravarel.Adk.Internal;

namespace Dravarel.Adk
{
	public class LightstyleCollection : IEnumerable<Lightstyle>
	{
		private Document m_document;

		internal LightstyleCollection(Document doc)
		{
			m_document = doc;
		}

		#region IEnumerable Members

		public IEnumerator<Lightstyle> GetEnumerator()
		{
			LightstyleEnumerator lightstyleEnum = m_document.Helper.LightstyleEnumerator();
			for (Lightstyle lightstyle = lightstyleEnum.Lightstyle; lightstyle != null; )
			{
				Lightstyle m = lightstyle;
				// Fetches the next lightstyle before yielding the current one, so the enumerator
				// is already advanced when the caller resumes.
				lightstyle = lightstyleEnum.Next();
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
		/// Lookup goes to the Helper rather than scanning the sequence, and the name is passed on
		/// without a null check.
		/// </summary>
		public Lightstyle this[string name]
		{
			get
			{
				return m_document.Helper.FindLightstyle(name);
			}
		}

		#endregion
	}
}
