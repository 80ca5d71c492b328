/*
 * Keeps a cursor over a link attribute datum that MoveNext advances toward Count and Reset returns
 * to -1, one step before the first entry.
 */
using System.Runtime.InteropServices;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    sealed partial class AdkLinkAttributeDatumFreeEnumerator : System.Collections.IEnumerator
    {
        AdkDocument m_document;
        AdkLinkAttributeDatumFree m_datum;
        int m_index;

        public sealed override string ToString ()
        {
            return string.Format("{0}", base.ToString ());
        }
        /// <summary>
        /// U1 marshals the result as a single byte for interop callers; managed callers see an
        /// ordinary bool.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public bool MoveNext ()
        {
            int fileCount = m_datum.Count;
            int index = this.m_index;
            // With Count 0 the first call moves the cursor from -1 to 0 and returns false, and the
            // cursor stays there afterwards.
            if (index < fileCount)
                this.m_index = index + 1;
            return this.m_index < fileCount;
        }
        public void Reset ()
        {
            m_index = -1;
        }
        internal AdkLinkAttributeDatumFreeEnumerator (AdkDocument document, AdkLinkAttributeDatumFree datum)
        {
            m_document = document;
            m_datum = datum;
            m_index = -1;
        }
    }
}
