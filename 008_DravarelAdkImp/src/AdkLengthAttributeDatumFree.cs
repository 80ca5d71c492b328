/*
 * Shows a native KRAttribute block as a read-only list of doubles, multiplying each stored element
 * by 0.0001 on every read. The indexer, Contains, IndexOf and CopyTo each hold a DocInterlock on
 * the document for the duration of their access. Every mutator throws NotSupportedException. The
 * constructor adds the block's allocSize as GC memory pressure, and the finalizer calls
 * ReleaseNative, so the block pointer is used for as long as the object lives.
 */
using System;
using System.Collections.Generic;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    internal partial class AdkLengthAttributeDatumFree : LengthAttributeDatum
    {
        #region LengthAttributeDatum members

        /// <summary>
        /// Narrows the native ulong count to Int32 and reads it without a DocInterlock.
        /// </summary>
        public override Int32 Count
        {
            get
            {
                unsafe
                {
                    return (Int32)m_attp->count;
                }
            }
        }

        public override Boolean IsSynchronized
        {
            get { return true; }
        }

        public override double this[Int32 index]
        {
            get
            {
                unsafe
                {
                    // Disposed by the using block even when a range check throws.
                    using (DocInterlock lock1 = new DocInterlock(m_document, true, false))
                    {
                        // Rejected before the unsigned cast, since -1 would otherwise wrap to 2^64
                        // - 1.
                        if (index < 0)
                            throw new ArgumentOutOfRangeException();
                        UInt64 i = (UInt64)index;

                        if (i >= m_attp->count)
                            throw new ArgumentOutOfRangeException();

                        // For example, a stored element of 12345 reads back as 1.2345.
                        return m_attp->element[i] * (0.0001);
                    }
                }
            }
            set
            {
                throw new NotSupportedException("Attribute is read-only");
            }
        }

        public override Object SyncRoot
        {
            // The object itself is the SyncRoot, whereas the record-based datums use the document.
            get { return this; }
        }

        public override IAttributed Attributed
        {
            get { return m_parent; }
        }

        public override Int32 Add(double value)
        {
            throw new NotSupportedException("Attribute is read-only");
        }

        public override void Clear()
        {
            throw new NotSupportedException("Attribute is read-only");
        }

        public override Boolean Contains(double value)
        {
            unsafe
            {
                using (DocInterlock lock1 = new DocInterlock(m_document, true, false))
                {
                    for (UInt64 i = 0; i < m_attp->count; ++i)
                    {
                        double j = m_attp->element[i] * (0.0001);
                        // Exact equality on the scaled value, so the caller must pass the same
                        // product the indexer yields. An empty block gives false.
                        if (j == value)
                            return true;
                    }
                    return false;
                }
            }
        }

        public override void CopyTo(Array array, Int32 index)
        {
            unsafe
            {
                using (DocInterlock lock1 = new DocInterlock(m_document, true, false))
                {
                    for (UInt64 i = 0; i < m_attp->count; ++i)
                    {
                        // Slot index + i receives the scaled value. Array.SetValue throws for a
                        // slot past the end or an incompatible type, after the earlier slots are
                        // already filled.
                        array.SetValue(m_attp->element[i] * (0.0001), (Int32)((UInt64)index + i));
                    }
                }
            }
        }

        public override void Delete()
        {
            throw new NotSupportedException("Attribute is read-only");
        }
        public override Int32 IndexOf(double value)
        {
            unsafe
            {
                using (DocInterlock lock1 = new DocInterlock(m_document, true, false))
                {
                    for (UInt64 i = 0; i < m_attp->count; ++i)
                    {
                        double j = m_attp->element[i] * (0.0001);
                        // Returns the first matching position, or -1 after a scan with no match.
                        if (j == value)
                            return (int)i;
                    }
                    return -1;
                }
            }
        }

        public override void Insert(Int32 index, double value)
        {
            throw new NotSupportedException("Attribute is read-only");
        }

        public override void Remove(double value)
        {
            throw new NotSupportedException("Attribute is read-only");
        }

        public override void RemoveAt(Int32 index)
        {
            throw new NotSupportedException("Attribute is read-only");
        }

        public override System.Collections.IEnumerator GetEnumerator()
        {
            return new AdkLengthAttributeDatumFreeEnumerator(m_document, this);
        }

        #endregion

        /// <summary>
        /// Native block; count, element and allocSize are read through this pointer.
        /// </summary>
        internal unsafe KRAttribute* m_attp;
        internal IAttributed m_parent;
        internal AdkDocument m_document;

        internal unsafe AdkLengthAttributeDatumFree(AdkDocument document, IAttributed parent, KRAttribute* attp)
        {
            m_attp = attp;
            m_parent = parent;
            m_document = document;
            // GC.AddMemoryPressure throws ArgumentOutOfRangeException for a zero or negative long,
            // and attp is dereferenced here, so it must be non-null.
            GC.AddMemoryPressure((long)m_attp->allocSize);
        }

        ~AdkLengthAttributeDatumFree()
        {
            ReleaseNative();
        }

        /// <summary>
        /// A free datum never reports itself deleted.
        /// </summary>
        public override Boolean IsDeleted
        {
            get { return false; }
        }

        public override Document Document
        {
            get
            {
                return m_document.Document;
            }
        }
    }
}
