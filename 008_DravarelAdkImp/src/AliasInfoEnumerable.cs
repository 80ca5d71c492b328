/*
 * Deferred sequence of aliases in a document, filtered by a search pattern and an alias type. Each
 * GetEnumerator call builds a fresh AliasInfoEnumerator from these stored settings, so the same
 * enumerable can be walked more than once.
 */
using System.Collections.Generic;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    class AliasInfoEnumerable : System.Collections.Generic.IEnumerable<Dravarel.Adk.Alias>
    {
        private AdkDocument m_document;
        private string m_aliasSearchPattern = null;
        private int m_aliasType;

        public AliasInfoEnumerable(
            AdkDocument document,
            string aliasSearchPattern,
            int aliasType)
        {
            this.m_document = document;
            this.m_aliasSearchPattern = aliasSearchPattern;
            this.m_aliasType = aliasType;
        }

        public virtual System.Collections.IEnumerator GetEnumeratorX()
        {
            return this.GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            // Non-generic callers are routed through the virtual GetEnumeratorX, so an override
            // there applies to both interfaces.
            return this.GetEnumeratorX();
        }

        public virtual System.Collections.Generic.IEnumerator<Dravarel.Adk.Alias> GetEnumerator ()
        {
            // The interlock is created with both flags false and disposed as this method returns,
            // so it spans only the construction of the enumerator.
            using (DocInterlock lock1 = new DocInterlock(this.m_document, false, false))
                return new AliasInfoEnumerator (this.m_document, lock1, this.m_aliasSearchPattern, this.m_aliasType);
        }
    }
}
