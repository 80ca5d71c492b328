/*
 * Holds the state for walking an AdkAreaAttributeDatum: the owning document, the datum being
 * walked and a position index. ToString appends the document's own text in parentheses after the
 * default type name.
 */
using System;
using System.Collections;
using Dravarel.Adk;


namespace Dravarel.AdkImp
{
	/// <summary>
	/// Description for AreaAttributeDatumEnumerator.
	/// </summary>
	internal sealed partial class AdkAreaAttributeDatumEnumerator : IEnumerator
	{
		private AdkDocument m_document;

		private AdkAreaAttributeDatum m_datum;

		private int m_index;

        public override String ToString()
        {
            string docstr = m_document.ToString();
            return String.Format("{0} ({1})", base.ToString(), docstr);
        }

		internal AdkAreaAttributeDatumEnumerator(AdkDocument document, AdkAreaAttributeDatum datum)
		{
			m_document = document;
			m_datum = datum;
			// The position starts at -1, before the first element.
			m_index = -1;
		}
	}
}
