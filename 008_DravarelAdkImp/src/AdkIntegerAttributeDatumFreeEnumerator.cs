/*
 * Enumerates the values of an integer attribute datum. Each value is fetched through
 * GetIntegerDatum_attp while a DocInterlock on the document is held. MoveNext advances a cursor
 * starting at -1, and Current reads the entry under it, so MoveNext must return true first.
 */
using System;
using System.Runtime.InteropServices;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    sealed unsafe class AdkIntegerAttributeDatumFreeEnumerator : System.Collections.IEnumerator
    {
        AdkDocument m_document;
        AdkIntegerAttributeDatumFree m_datum;
        int m_index;

        public sealed override string ToString ()
        {
            return string.Format("{0}", base.ToString ());
        }
        public Object Current { get {
            using(DocInterlock lock1 = new DocInterlock (m_document, true, false)) {
                try {
                    // The index is cast to UInt64 for the native call, and the result is boxed
                    // into the object Current returns.
                    return AdkNative.GetIntegerDatum_attp (m_datum.m_attp, (System.UInt64) m_index);
                } catch (System.ArgumentOutOfRangeException e) {
                    // An out-of-range read is turned into InvalidOperationException, with the
                    // native exception kept as the inner exception.
                    throw new System.InvalidOperationException ("Attribute enumeration out of range", e);
                }
            }
        } }
        [return: MarshalAs(UnmanagedType.U1)]
        public bool MoveNext ()
        {
            int fileCount = m_datum.Count;
            int index = this.m_index;
            // Never moves past Count. With Count 3 the calls return true, true, true, then false,
            // and the cursor stays at 3 afterwards.
            if (index < fileCount)
                this.m_index = index + 1;
            return this.m_index < fileCount;
        }
        public void Reset ()
        {
            // Rewinds to -1, the same start the constructor sets.
            m_index = -1;
        }
        internal AdkIntegerAttributeDatumFreeEnumerator (AdkDocument document, AdkIntegerAttributeDatumFree datum)
        {
            m_document = document;
            m_datum = datum;
            m_index = -1;
        }
    }
}
