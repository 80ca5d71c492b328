/*
 * Enumerators over a single-precision attribute datum, each holding the document, the datum and an
 * index cursor that starts at -1, before the first element. The Free variant moves the cursor
 * against the datum's Count and reads each value through the datum's native attribute pointer
 * under a DocInterlock on the document, returning it boxed as a float.
 */
using System;
using System.Collections;

namespace Dravarel.AdkImp
{
	internal sealed partial class AdkSingleAttributeDatumEnumerator : IEnumerator
	{
		public sealed override string ToString()
		{
			string name = m_document.ToString();
			return String.Format("{0} ({1})", base.ToString(), name);
		}

		internal AdkSingleAttributeDatumEnumerator(AdkDocument document, AdkSingleAttributeDatum datum)
		{
			m_document = document;
			m_datum    = datum;
			m_index    = -1;
		}

		private AdkDocument                m_document;
		private AdkSingleAttributeDatum    m_datum;
		private int                        m_index;
	}


	internal sealed class AdkSingleAttributeDatumFreeEnumerator : IEnumerator
	{
		public sealed override string ToString()
		{
			return String.Format("{0}", base.ToString());
		}

		public unsafe bool MoveNext()
		{
			int count = m_datum.Count;
			// The cursor stops at Count: with Count 3, calls move it to 0, 1 and 2 returning true,
			// then to 3 returning false, and later calls leave it at 3.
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

		public unsafe object Current
		{
			get
			{
				object value;

				using(new DocInterlock(m_document, true, false))
				{
					try
					{
						value = (float)m_datum.m_attp->atSingleGet(m_index);
					}
					catch(ArgumentOutOfRangeException e)
					{
						// A range error from the native read is rethrown as
						// InvalidOperationException, the IEnumerator exception for a bad position,
						// with the original kept as inner exception.
						throw new InvalidOperationException("Attribute enumeration out of range", e);
					}
				}

				return value;
			}
		}

		internal AdkSingleAttributeDatumFreeEnumerator(AdkDocument document, AdkSingleAttributeDatumFree datum)
		{
			m_document = document;
			m_datum    = datum;
			m_index    = -1;
		}

		private AdkDocument                    m_document;
		private AdkSingleAttributeDatumFree    m_datum;
		private int                            m_index;
	}
}
