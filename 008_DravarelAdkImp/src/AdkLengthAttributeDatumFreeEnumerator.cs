/*
 * Enumerates the values of a length attribute datum. Each value is read as a double from native
 * storage under a DocInterlock on the document and multiplied by 0.0001. MoveNext advances a
 * cursor from -1 and must return true before Current is read.
 */
using System;
using System.Runtime.InteropServices;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    sealed unsafe class AdkLengthAttributeDatumFreeEnumerator : System.Collections.IEnumerator
    {
        AdkDocument m_document;
        AdkLengthAttributeDatumFree m_datum;
        int m_index;

        public sealed override string ToString ()
        {
            return string.Format("{0}", base.ToString ());
        }
        public Object Current { get {
            using(DocInterlock lock1 = new DocInterlock (m_document, true, false)) {
                try {
                    // Scaling happens before boxing: a raw value of 25000 comes back as 2.5.
                    return AdkNative.GetDoubleDatum_attp (m_datum.m_attp, (System.UInt64) m_index) * 0.0001;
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
            // The cursor stops at Count. With Count 1 the calls return true, then false, and every
            // later call stays at 1 and returns false.
            if (index < fileCount)
                this.m_index = index + 1;
            return this.m_index < fileCount;
        }
        public void Reset ()
        {
            m_index = -1;
        }
        internal AdkLengthAttributeDatumFreeEnumerator (AdkDocument document, AdkLengthAttributeDatumFree datum)
        {
            m_document = document;
            m_datum = datum;
            m_index = -1;
        }
    }
}
