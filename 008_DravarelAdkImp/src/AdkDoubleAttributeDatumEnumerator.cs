/*
 * Holds a document, a double attribute datum and a cursor that starts at -1, one step before the
 * first value.
 */
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    sealed partial class AdkDoubleAttributeDatumEnumerator : System.Collections.IEnumerator
    {
        AdkDocument m_document;
        AdkDoubleAttributeDatum m_datum;
        int m_index;

        public sealed override string ToString ()
        {
            // Appends the document's text in parentheses to the default type name.
            string str1 = this.m_document.ToString();
            return string.Format("{0} ({1})", base.ToString(), str1);
        }
        internal AdkDoubleAttributeDatumEnumerator  (AdkDocument document, AdkDoubleAttributeDatum datum)
        {
            this.m_document = document;
            this.m_datum = datum;
            this.m_index = -1;
        }
    }
}
