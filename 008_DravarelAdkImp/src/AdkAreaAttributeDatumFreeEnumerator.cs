/*
 * Walks the values of an area attribute datum by index, reading each one from native storage and
 * scaling it by 1e-08. MoveNext moves a cursor that starts at -1, and Current reads the entry
 * under that cursor while a DocInterlock on the document is held. MoveNext must return true before
 * Current is read.
 */
using System;
using System.Runtime.InteropServices;

namespace Dravarel.AdkImp
{
    sealed unsafe class AdkAreaAttributeDatumFreeEnumerator : System.Collections.IEnumerator
    {
        AdkDocument m_document;
        AdkAreaAttributeDatumFree m_datum;
        /// <summary>
        /// Cursor position: -1 before the first MoveNext, then 0 upward, stopping at Count.
        /// </summary>
        int m_index;

        public sealed override string ToString ()
        {
            return string.Format("{0}", base.ToString ());
        }
        /** %jadoc{enum}
 * @yield	"%Area"
%Area returned
 */
        public Object Current { get {
            using(DocInterlock lock1 = new DocInterlock (m_document, true, false)) {
                try {
                    // The raw native double is scaled before it is boxed, so a raw value of
                    // 250000000 comes back as 2.5.
                    return AdkNative.GetDoubleDatum_attp (m_datum.m_attp, (System.UInt64) m_index) * 1e-08;
                } catch (System.ArgumentOutOfRangeException e) {
                    // An out-of-range read surfaces as InvalidOperationException, and the native
                    // exception is kept as the inner exception.
                    throw new System.InvalidOperationException ("Attribute enumeration out of range", e);
                }
            }
        } }
        /** %jadoc{enum}
 * @yield	"true", "false"
Whether more attributes are available
 */
        [return: System.Runtime.InteropServices.MarshalAs(UnmanagedType.U1)]
        public bool MoveNext ()
        {
            int fileCount = m_datum.Count;
            int index;
            
            index = m_index;
            // Count is read fresh on each call. With Count 2 the cursor goes from -1 to 0 (true),
            // from 0 to 1 (true), then from 1 to 2 (false), and it stays at 2 afterwards. With
            // Count 0 the first call already returns false.
            if (index < fileCount)
                m_index = index + 1;
            
            return m_index < fileCount ? true : false;
        }
        public void Reset ()
        {
            m_index = -1;
        }
        internal AdkAreaAttributeDatumFreeEnumerator (AdkDocument document, AdkAreaAttributeDatumFree datum)
        {
            m_document = document;
            m_datum = datum;
            m_index = -1;
        }
    }
}
