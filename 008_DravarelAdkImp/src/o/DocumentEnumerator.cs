/*
 * Presents a sequence of AdkDocument wrappers as Dravarel.Adk.Document items by forwarding
 * MoveNext and Reset to the wrapped enumerator and unwrapping each current item.
 */
using System;
using System.Collections.Generic;

namespace Dravarel.AdkImp.Enumerators
{
    internal class DocumentEnumerator :  IEnumerator<Dravarel.Adk.Document>
    {
        private IEnumerator<Dravarel.AdkImp.AdkDocument> m_docs;

        public DocumentEnumerator(IEnumerator<Dravarel.AdkImp.AdkDocument> docs)
        {
            m_docs = docs;
        }

        public virtual bool MoveNext()
        {
            return m_docs.MoveNext();
        }

        public virtual void Reset()
        {
            m_docs.Reset();
        }
       
        object System.Collections.IEnumerator.Current
        {
            get { return Current; }
        }

        public virtual Dravarel.Adk.Document Current
        {
            // Reads the current wrapper's Document on each access, so reading before MoveNext or
            // past the end behaves as the wrapped enumerator does.
            get { return m_docs.Current.Document; }
        }

        /// <summary>
        /// Holds nothing of its own to release; subclasses may override it.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion
    }
}
