/*
 * Enumerators over a URL attribute datum that keep the document, the datum and a cursor starting
 * at -1; the non-Free one's ToString appends the document's own ToString in parentheses.
 */
using System;
using System.Collections;

namespace Dravarel.AdkImp
{
	internal sealed partial class AdkUrlAttributeDatumEnumerator : IEnumerator
	{
		public sealed override string ToString()
		{
			string name = m_document.ToString();
			return String.Format("{0} ({1})", base.ToString(), name);
		}

		internal AdkUrlAttributeDatumEnumerator(AdkDocument document, AdkUrlAttributeDatum datum)
		{
			m_document = document;
			m_datum    = datum;
			m_index    = -1;
		}

		private AdkDocument     m_document;
		private AdkUrlAttributeDatum    m_datum;
		private int                        m_index;
	}


	internal sealed partial class AdkUrlAttributeDatumFreeEnumerator : IEnumerator
	{
		public sealed override string ToString()
		{
			return String.Format("{0}", base.ToString());
		}

		public bool MoveNext()
		{
			int count = m_datum.Count;
			// With Count 2 the cursor goes to 0 and 1 with true, then to 2 with false; if Count
			// later drops below the cursor, no step is taken and the call still returns false.
			if (m_index < count)
			{
				m_index = m_index + 1;
			}

			return (m_index < count);
		}

		public void Reset()
		{
			m_index = -1;
		}

		internal AdkUrlAttributeDatumFreeEnumerator(AdkDocument document, AdkUrlAttributeDatumFree datum)
		{
			m_document = document;
			m_datum    = datum;
			m_index    = -1;
		}

		private AdkDocument                    m_document;
		private AdkUrlAttributeDatumFree    m_datum;
		private int                            m_index;
	}
}
