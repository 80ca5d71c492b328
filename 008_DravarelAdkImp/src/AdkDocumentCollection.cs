/*
 * Keeps the application's open documents as a list of AdkDocument helpers while presenting the
 * public Document wrappers to callers. The list is created on first need with capacity 8, so a
 * fresh collection reports Count 0 and enumerates nothing. Lookup by name or index, enumeration
 * and CopyTo each return the helper's Document rather than the helper. Add and Remove keep the
 * list current.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace Dravarel.AdkImp
{
    internal class AdkDocumentCollection : Adk.DocumentCollection
    {
        private List<AdkDocument> m_docs;

        public override Dravarel.Adk.Document this[String docName]
        {
            get
            {
                // Name matching ignores case through String.Compare and returns the first match;
                // an unknown name, or an empty collection, throws ArgumentOutOfRangeException.
                if (null == docName)
                    throw (new ArgumentNullException("docName"));

                List<AdkDocument> docs = this.m_docs;

                if (null != docs)
                foreach (AdkDocument doc in docs)
                    if (0 == String.Compare(doc.Name, docName, true))
                        return doc.Document;

                throw new ArgumentOutOfRangeException("docName", docName, "Document not open");
            }
        }

        public override Dravarel.Adk.Document this[int docIndex]
        {
            get
            {
                // let exceptions bubble out if no doc at that index
                return this.m_docs[docIndex].Document;
            }
        }

        /// <summary>
        /// Ensures the list exists, then wraps its enumerator. Adding or removing documents during
        /// enumeration makes the underlying List enumerator throw InvalidOperationException.
        /// </summary>
        public override IEnumerator GetEnumerator()
        {
            if (null == this.m_docs)
                this.m_docs = new List<AdkDocument>(8);

            return new Enumerators.DocumentEnumerator(this.m_docs.GetEnumerator());
        }

        public override Int32 Count
        {
            get
            {
                List<AdkDocument> docs = this.m_docs;

                if (null == docs)
                    return 0;
            else
                    return docs.Count;
            }
        }

        public override Boolean IsSynchronized
        {
            get { return false; }
        }

        /// <summary>
        /// IsSynchronized is false; callers needing thread safety lock on this collection itself.
        /// </summary>
        public override Object SyncRoot
        {
            get { return this; }
        }

        public override void CopyTo(Array array, Int32 index)
        {
            if (null == array)
                throw new ArgumentNullException("array");
            if (0 > index)
                throw new ArgumentOutOfRangeException("index");
            if (1 != array.Rank)
                throw new ArgumentException("multidimensional", "array");
            if (null == m_docs)
                m_docs = new List<AdkDocument>(8);

            // Example: three documents copied at index 2 need an array length of at least 5 and
            // fill slots 2, 3 and 4.
            Int32 filled = m_docs.Count + index;
            if (array.Length < filled)
                throw new ArgumentException("wrong size", "array");

            foreach (AdkDocument doc in m_docs)
                array.SetValue(doc.Document, index++);
        }

        public void Add(AdkDocument value)
        {
            if (null == this.m_docs)
                m_docs = new List<AdkDocument>(8);

            // Duplicates are not rejected.
            this.m_docs.Add(value);
        }

        public void Remove(AdkDocument doc)
        {
            // List.Remove drops only the first occurrence and returns quietly when the document is
            // absent.
            this.m_docs.Remove(doc);
        }
    }
}
