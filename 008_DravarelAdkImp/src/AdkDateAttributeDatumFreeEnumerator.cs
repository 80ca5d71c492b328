/*
 * Enumerates the values of a date attribute datum. Each value is read from native storage as a
 * double under a DocInterlock on the document, then passed through AdkNative.getNullableDateTime.
 * MoveNext advances a cursor starting at -1 and must return true before Current is read.
 */
using System;
using System.Runtime.InteropServices;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    sealed unsafe class AdkDateAttributeDatumFreeEnumerator : System.Collections.IEnumerator
    {
        AdkDocument m_document;
        AdkDateAttributeDatumFree m_datum;
        int m_index;

        public sealed override string ToString ()
        {
            // Yields the same text as base.ToString.
            return string.Format("{0}", base.ToString ());
        }
        public Object Current { get {
            using(DocInterlock lock1 = new DocInterlock (m_document, true, false)) {
                try {
                    return AdkNative.getNullableDateTime (AdkNative.GetDoubleDatum_attp (m_datum.m_attp, (System.UInt64) m_index));
                } catch (System.ArgumentOutOfRangeException e) {
                    // Out-of-range reads surface as InvalidOperationException, with the native
                    // exception kept as the inner exception.
                    throw new System.InvalidOperationException ("Attribute enumeration out of range", e);
                }
            }
        } }
        [return: MarshalAs(UnmanagedType.U1)]
        public bool MoveNext ()
        {
            int fileCount = m_datum.Count;
            int index = this.m_index;
            // The cursor stops at Count. With Count 1, the first call gives 0 and true, the next
            // gives 1 and false, and later calls stay at 1 and return false.
            if (index < fileCount)
                this.m_index = index + 1;
            return this.m_index < fileCount;
        }
        public void Reset ()
        {
            // Rewinds to the same -1 start the constructor sets.
            m_index = -1;
        }
        internal AdkDateAttributeDatumFreeEnumerator (AdkDocument document, AdkDateAttributeDatumFree datum)
        {
            m_document = document;
            m_datum = datum;
            m_index = -1;
        }
    }
}
