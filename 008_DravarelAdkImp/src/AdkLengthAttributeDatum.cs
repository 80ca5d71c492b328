/*
 * Wraps one length attribute that is identified by a record number inside an AdkDocument and tied
 * to an IAttributed parent. Element reads come from the base class, and GetEnumerator returns an
 * AdkLengthAttributeDatumEnumerator over the same document. The finalizer calls ReleaseNative, and
 * disconnect suppresses that finalizer.
 */
using System;
using System.Collections.Generic;
using Dravarel.Adk;
using System.ComponentModel;

namespace Dravarel.AdkImp
{
    internal partial class AdkLengthAttributeDatum : LengthAttributeDatum, IAttributeDatumImp
    {
        #region IAttributeDatumImp Members
        [Browsable(false)]
        public virtual ulong Rec
        {
            set
            {
                m_rec = value;
            }
            get
            {
                return m_rec;
            }
        }
        [Browsable(false)]
        public virtual AdkDocument AdkDocument
        {
            get
            {
                return m_document;
            }
        }
        #endregion
        /// <summary>
        /// XORs the document hash with ulong.GetHashCode, which folds the upper 32 bits into the
        /// lower. For example, rec 6 with a document hash of 9 gives 9 ^ 6 = 15, so wrappers over
        /// the same record and document collide deliberately.
        /// </summary>
        public override int GetHashCode()
        {
            ulong rec = m_rec;
            return m_document.GetHashCode() ^ rec.GetHashCode();
        }
        /// <summary>
        /// After GC.SuppressFinalize the finalizer never calls ReleaseNative for this instance.
        /// </summary>
        public virtual void disconnect()
        {
            GC.SuppressFinalize(this);

        }
        internal AdkDocument m_document;
        internal IAttributed m_parent;
        internal ulong m_rec;

        internal AdkLengthAttributeDatum(AdkDocument document, IAttributed parent, ulong rec)
        {
            m_document = document;
            m_parent = parent;
            m_rec = rec;
        }

        ~AdkLengthAttributeDatum()
        {
            ReleaseNative();
        }

        #region SimpleAttributeDatum Members

        public override Boolean IsSynchronized
        {
            get { return false; }
        }

        /// <summary>
        /// Callers synchronize on the shared document rather than on this wrapper.
        /// </summary>
        public override Object SyncRoot
        {
            get { return m_document; }
        }

        public override IAttributed Attributed
        {
            get { return m_parent; }
        }

        public override System.Collections.IEnumerator GetEnumerator()
        {
            return new AdkLengthAttributeDatumEnumerator(m_document, this);
        }

        #endregion
    }
}
