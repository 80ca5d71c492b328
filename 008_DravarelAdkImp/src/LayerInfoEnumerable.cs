/*
 * Deferred sequence of layer descriptors in a document, filtered by an alias pattern and a name
 * pattern. Nothing is read until GetEnumerator, which checks that the document is still open and
 * then builds a new LayerInfoEnumerator on each call.
 */
using System;
using System.Collections.Generic;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    class LayerInfoEnumerable : System.Collections.Generic.IEnumerable<Dravarel.Adk.LayerDescriptor>
    {
        private AdkDocument m_document;
        private string m_aliasSearchPattern = null;
        private string m_nameSearchPattern = null;

        public LayerInfoEnumerable(AdkDocument document, string aliasSearchPattern, string nameSearchPattern)
        {
            this.m_document = document;
            this.m_aliasSearchPattern = aliasSearchPattern;
            this.m_nameSearchPattern = nameSearchPattern;
        }

        public virtual System.Collections.IEnumerator GetEnumeratorX ()
        {
            return this.GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator ()
        {
            return this.GetEnumeratorX();
        }

        public virtual System.Collections.Generic.IEnumerator<Dravarel.Adk.LayerDescriptor> GetEnumerator ()
        {
            AdkDocument document = this.m_document;
            // The disposal check runs on each GetEnumerator call, not at construction. An
            // enumerable made before the document is disposed therefore fails only when
            // enumerated, naming the public Document type.
            if (document.m_disposed) throw new ObjectDisposedException (typeof (Dravarel.Adk.Document).FullName);
            return new LayerInfoEnumerator (document, m_aliasSearchPattern, m_nameSearchPattern);
        }
    }
}
