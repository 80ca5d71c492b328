/*
 * Exposes a native KRAttribute block as a read-only list of doubles, returning each stored element
 * unscaled. The indexer, Contains, IndexOf and CopyTo take a DocInterlock on the document around
 * their access to the block. Every mutating member throws NotSupportedException. The constructor
 * charges allocSize to the GC as memory pressure, and the finalizer calls ReleaseNative, so the
 * block must stay readable for the object's lifetime.
 */
using System;
using System.Collections.Generic;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    internal partial class AdkDoubleAttributeDatumFree : DoubleAttributeDatum
    {
        #region DoubleAttributeDatum members

        /// <summary>
        /// The ulong count is narrowed to Int32, and no DocInterlock is taken here.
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
                    // The using statement disposes the interlock even when the range checks throw.
                    using (DocInterlock lock1 = new DocInterlock(m_document, true, false))
                    {
                        // Checked before the unsigned cast, because -1 would otherwise become 2^64
                        // - 1.
                        if (index < 0)
                            throw new ArgumentOutOfRangeException();
                        UInt64 i = (UInt64)index;

                        if (i >= m_attp->count)
                            throw new ArgumentOutOfRangeException();

                        return m_attp->element[i];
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
            // This object itself serves as SyncRoot, while the record-based classes use the
            // document.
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
                        // Plain == comparison, so a NaN argument never matches. An empty block
                        // returns false.
                        if (m_attp->element[i] == value)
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
                        // Writes element i to slot index + i. Array.SetValue throws for a slot
                        // past the end or an incompatible element type, and any slots already
                        // written stay written.
                        array.SetValue(m_attp->element[i], (Int32)((UInt64)index + i));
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
                        // The first matching position wins; -1 means no element matched.
                        if (m_attp->element[i] == value)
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
            return new AdkDoubleAttributeDatumFreeEnumerator(m_document, this);
        }

        #endregion

        /// <summary>
        /// Pointer into native memory, dereferenced on every read.
        /// </summary>
        internal unsafe KRAttribute* m_attp;
        internal IAttributed m_parent;
        internal AdkDocument m_document;

        internal unsafe AdkDoubleAttributeDatumFree(AdkDocument document, IAttributed parent, KRAttribute* attp)
        {
            m_attp = attp;
            m_parent = parent;
            m_document = document;
            // A zero or negative long passed to GC.AddMemoryPressure throws
            // ArgumentOutOfRangeException, and attp is dereferenced without a null check.
            GC.AddMemoryPressure((long)m_attp->allocSize);
        }

        ~AdkDoubleAttributeDatumFree()
        {
            ReleaseNative();
        }

        /// <summary>
        /// Always false for a free datum.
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
