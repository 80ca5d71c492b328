/*
 * Turns attribute records into AttributeDatum wrappers and lists the Attribute children of a
 * record. Wrap picks the wrapper class from the record's stored type, or, for a ConstDocument,
 * builds a detached copy from a native snapshot. The collection's indexer and the enumerator both
 * go through Wrap, so every datum they hand out follows the same rule. The enumerator takes its
 * list of child records on the first MoveNext and keeps it until Reset.
 */
using System;
using System.Collections;
using AdkKernel;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
    internal static partial class DatumRecords
    {
        /// <summary>
        /// The wrapper for an attribute record: record-backed, or, in a document this session does
        /// not own, a read-only copy.
        /// </summary>
        internal static unsafe AttributeDatum Wrap(AdkDocument document, IAttributed parent, ulong rec)
        {
            // A ConstDocument gets a copy built from AdkNative.AttributeSnapshot instead of a
            // record-backed wrapper. The interlock is held only while the snapshot is taken.
            if (document is ConstDocument)
            {
                using (DocInterlock l = new DocInterlock(document, false, false))
                    return AdkAttributeDatumCollection.create(document, parent, AdkNative.AttributeSnapshot(l.adkDoc(), rec));
            }
            // A record with no type field reads 0. Any type value not listed below, eLINK among
            // them, gets a link datum.
            switch ((AttType)(int)document.GetNumber(rec, "type", 0))
            {
                case AttType.eASCIISTR: return new AdkTextAttributeDatum(document, parent, rec);
                case AttType.eENUM: return new AdkEnumerationAttributeDatum(document, parent, rec);
                case AttType.eDOUBLE: return new AdkDoubleAttributeDatum(document, parent, rec);
                case AttType.eFLOAT: return new AdkSingleAttributeDatum(document, parent, rec);
                case AttType.eINTEGER: return new AdkIntegerAttributeDatum(document, parent, rec);
                case AttType.eLENGTH: return new AdkLengthAttributeDatum(document, parent, rec);
                case AttType.eAREA: return new AdkAreaAttributeDatum(document, parent, rec);
                case AttType.eVOLUME: return new AdkVolumeAttributeDatum(document, parent, rec);
                case AttType.eDATE: return new AdkDateAttributeDatum(document, parent, rec);
                case AttType.eURL: return new AdkUrlAttributeDatum(document, parent, rec);
                default: return new AdkLinkAttributeDatum(document, parent, rec);
            }
        }
    }

    internal sealed partial class AdkAttributeDatumCollection
    {
        public override int Count
        {
            // Counts the Attribute children afresh on each call, so the count follows records
            // added or deleted since the last call.
            get { return this.m_ablRec.AdkDocument.Children(this.m_ablRec.Rec, RecKind.Attribute).Length; }
        }

        /// <summary>The first datum of the mnemonic, or null.</summary>
        public override AttributeDatum this[string mnemonicName]
        {
            get
            {
                AdkDocument document = this.m_ablRec.AdkDocument;
                // A linear scan in child order using ordinal == comparison. When several data
                // share a mnemonic, the later ones cannot be reached through this indexer.
                foreach (ulong rec in document.Children(this.m_ablRec.Rec, RecKind.Attribute))
                    if (document.GetText(rec, "mnemonic") == mnemonicName)
                        return DatumRecords.Wrap(document, this.m_attributed, rec);
                return null;
            }
        }

        public override void CopyTo(Array array, int index)
        {
            // Walks this collection's own enumerator, so each element is a fresh wrapper.
            // Array.SetValue throws if the array is too short or of the wrong element type.
            foreach (object datum in this)
                array.SetValue(datum, index++);
        }
    }

    internal sealed partial class AttributeDatumEnumerator
    {
        private ulong[] m_recs;
        private int m_position;

        /// <summary>The records are taken on the first call; state 2 is past the end.</summary>
        public bool MoveNext()
        {
            // Once past the end, every call returns false until Reset.
            if (this.m_state == 2)
                return false;
            AdkDocument document = this.m_ablRec.AdkDocument;
            // The child list is read once, on the first MoveNext after construction or Reset, so
            // records added during enumeration are not seen.
            if (this.m_recs == null)
            {
                this.m_recs = document.Children(this.m_ablRec.Rec, RecKind.Attribute);
                this.m_position = -1;
            }
            // Running off the end clears the cursor, so Current holds no stale datum.
            if (++this.m_position >= this.m_recs.Length)
            {
                this.m_state = 2;
                this.m_cursor = null;
                return false;
            }
            this.m_cursor = DatumRecords.Wrap(document, this.m_attributed, this.m_recs[this.m_position]);
            this.m_state = 1;
            return true;
        }

        public void Reset()
        {
            // Dropping the snapshot makes the next MoveNext read the children again.
            this.m_recs = null;
            this.m_state = 0;
            this.m_cursor = null;
        }
    }
}
