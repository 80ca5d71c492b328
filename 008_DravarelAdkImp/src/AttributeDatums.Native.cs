/*
 * Implements the typed attribute data over attribute records and over their detached native
 * copies. Each record-backed datum keeps its values in one field of its record. On every operation
 * it reads the whole list, changes it in memory and writes it all back through DatumRecords, so no
 * value is cached between calls. Numeric kinds differ only in their toStored and fromStored pair,
 * text and URL data keep a list of strings, and link data pack each Hit into a fixed run of
 * numbers with Encode and Decode. The enumerators index into their datum by position. The Free
 * classes hold a native KRAttribute copy that ReleaseNative or Cleanup frees once.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using AdkKernel;
using Dravarel.Adk;
using Dravarel.Adk.UI;

namespace Dravarel.AdkImp
{
    /// <summary>
    /// Attribute records: kind Attribute under the record they describe, with "mnemonic", "type"
    /// and their values: numbers in stored units ("values"; length 0.1 mm, area 1e-8, volume
    /// 1e-12 of the API's units, dates as days since 17 November 1858), texts ("texts"), or links
    /// (KRAttribute.LinkWidth numbers each).
    /// </summary>
    internal static partial class DatumRecords
    {
        /// <summary>
        /// Date values are stored as offsets from this point. Subtracting it from a DateTime gives
        /// a TimeSpan whose TotalDays includes the fraction of a day.
        /// </summary>
        internal static readonly DateTime Epoch = new DateTime(1858, 11, 17);

        /// <summary>
        /// Throws unless 0 &lt;= index &lt; count. Callers that insert pass count + 1 so the end
        /// position is allowed: with 3 values, Insert accepts 0 to 3 while Set accepts only 0 to 2.
        /// </summary>
        internal static void Check(int index, int count)
        {
            if (index < 0 || index >= count)
                throw new ArgumentOutOfRangeException("index");
        }

        /// <summary>
        /// Returns a fresh List over the stored numbers, so changing it has no effect until Store
        /// writes it back.
        /// </summary>
        internal static List<double> Values(AdkDocument document, ulong rec)
        {
            return new List<double>(document.GetNumbers(rec, "values"));
        }

        /// <summary>
        /// Replaces the whole "values" field with the list's contents; there is no partial update.
        /// </summary>
        internal static void Store(AdkDocument document, ulong rec, List<double> values)
        {
            document.SetNumbers(rec, "values", values.ToArray());
        }

        /// <summary>The list operations the numeric data share, over their stored numbers.</summary>
        internal static T Get<T>(AdkDocument document, ulong rec, int index, Func<double, T> fromStored)
        {
            // Bounds are checked against the stored count before conversion. An out-of-range index
            // therefore throws ArgumentOutOfRangeException, which the enumerators turn into
            // InvalidOperationException.
            List<double> values = Values(document, rec);
            Check(index, values.Count);
            return fromStored(values[index]);
        }

        /// <summary>
        /// Read, change, write back: the whole list is rewritten to change one element, so the cost
        /// grows with the number of values.
        /// </summary>
        internal static void Set(AdkDocument document, ulong rec, int index, double stored)
        {
            List<double> values = Values(document, rec);
            Check(index, values.Count);
            values[index] = stored;
            Store(document, rec, values);
        }

        /// <summary>
        /// Returns the new element's index, which equals the old count: adding to 2 values returns
        /// 2.
        /// </summary>
        internal static int Add(AdkDocument document, ulong rec, double stored)
        {
            List<double> values = Values(document, rec);
            values.Add(stored);
            Store(document, rec, values);
            return values.Count - 1;
        }

        /// <summary>
        /// Writes to positions index, index + 1 and so on, so the array must have room for every
        /// value from index onward.
        /// </summary>
        internal static void CopyTo<T>(AdkDocument document, ulong rec, Array array, int index, Func<double, T> fromStored)
        {
            List<double> values = Values(document, rec);
            for (int i = 0; i < values.Count; i++)
                array.SetValue(fromStored(values[i]), index + i);
        }

        /// <summary>
        /// Tests each stored number with the caller's predicate, which converts the number back to
        /// the API type first. Returns the first match, or -1 if none matches.
        /// </summary>
        internal static int IndexOf(AdkDocument document, ulong rec, Func<double, bool> matches)
        {
            List<double> values = Values(document, rec);
            for (int i = 0; i < values.Count; i++)
                if (matches(values[i]))
                    return i;
            return -1;
        }

        internal static void Insert(AdkDocument document, ulong rec, int index, double stored)
        {
            List<double> values = Values(document, rec);
            Check(index, values.Count + 1);
            // Elements at and after index shift up by one. Inserting at the old count appends.
            values.Insert(index, stored);
            Store(document, rec, values);
        }

        internal static void RemoveAt(AdkDocument document, ulong rec, int index)
        {
            List<double> values = Values(document, rec);
            Check(index, values.Count);
            values.RemoveAt(index);
            Store(document, rec, values);
        }

        /// <summary>
        /// Text values live in the "texts" field, which is read through AdkNative under an
        /// interlock rather than through the document's number accessors.
        /// </summary>
        internal static unsafe List<string> Texts(AdkDocument document, ulong rec)
        {
            using (DocInterlock l = new DocInterlock(document, false, false))
                return new List<string>(AdkNative.GetTexts(l.adkDoc(), rec, "texts"));
        }

        /// <summary>
        /// Writes the whole text list back. The interlock here is opened with both flags true,
        /// where Texts opens it with both false.
        /// </summary>
        internal static unsafe void Store(AdkDocument document, ulong rec, List<string> texts)
        {
            using (DocInterlock l = new DocInterlock(document, true, true))
                AdkNative.SetTexts(l.adkDoc(), rec, "texts", texts.ToArray());
        }

        /// <summary>Moves a datum record under another record; into another document it goes as a copy.</summary>
        internal static ulong Move(AdkDocument from, ulong rec, AdkDocument to, ulong parentRec)
        {
            // Within one document, the record itself is moved under the new parent and keeps its
            // number.
            if (from == to)
            {
                to.MoveRecord(rec, parentRec, 0);
                return rec;
            }
            // Across documents, the record is copied under the new parent and the original is
            // deleted. The caller must therefore replace its stored record number with the one
            // returned.
            ulong copy = to.CopyRecord(from, rec, parentRec, 0);
            from.DeleteRecord(rec);
            return copy;
        }

        /// <summary>A link as numbers: geometry, snap type, position, layer, object and primitive records (-1: none), index, distance, justification.</summary>
        internal static double[] Encode(Hit hit)
        {
            // Without the Position flag, the position is stored as zeros. Hits lacking a position
            // therefore encode, and compare, the same whatever their Position property would
            // return.
            Point p = (hit.HitGeometry & HitGeometry.Position) == HitGeometry.Position ? hit.Position : new Point(0, 0, 0);
            // Takes the first of these numbers that the hit will give. For a hit whose line vertex
            // and line segment getters throw but whose ClumpVertexNumber answers, the index is
            // that clump vertex number.
            double index = first(() => hit.LineVertexNumber, () => hit.LineSegmentNumber, () => hit.ClumpVertexNumber, () => hit.ClumpEdgeNumber,
                () => hit.ClumpFaceNumber, () => hit.RasterVertexNumber, () => hit.RasterSegmentNumber, () => hit.OleVertexNumber,
                () => hit.OleSegmentNumber, () => hit.PhotoVertexNumber, () => hit.PhotoSegmentNumber);
            // The distance along a segment is chosen the same way, and is 0 when no getter
            // answers.
            double distance = first(() => hit.LineSegmentDistanceAlong, () => hit.ClumpEdgeDistanceAlong, () => hit.RasterSegmentDistanceAlong,
                () => hit.OleSegmentDistanceAlong, () => hit.PhotoSegmentDistanceAlong);
            double just = first(() => (int)hit.TextJustification);
            // Offsets 2 to 4 hold the position and 5 to 7 the layer, object and primitive records,
            // with the index at 8, the distance at 9 and the justification at 10. Decode reads the
            // same offsets, so the two methods must change together.
            return new double[] { (int)hit.HitGeometry, (int)hit.SnapType, p.X, p.Y, p.Z,
                recOf(hit.HitGeometry, HitGeometry.Layer, () => hit.Layer), recOf(hit.HitGeometry, HitGeometry.Obj, () => hit.Obj),
                recOf(hit.HitGeometry, HitGeometry.Primitive, () => hit.Primitive), index, distance, just };
        }

        /// <summary>
        /// Each getter is tried in turn. An InvalidOperationException moves on to the next getter,
        /// and if all of them throw the result is 0. Exceptions of any other type propagate to the
        /// caller.
        /// </summary>
        static double first(params Func<double>[] getters)
        {
            foreach (Func<double> get in getters)
            {
                try { return get(); }
                catch (InvalidOperationException) { }
            }
            return 0;
        }

        /// <summary>
        /// When the geometry lacks the part's flag, the slot is -1, which Decode maps back to null.
        /// Otherwise the part's record number is stored as a double.
        /// </summary>
        static double recOf(HitGeometry geometry, HitGeometry part, Func<object> get)
        {
            return (geometry & part) == part ? (double)((IDocObject)get()).Rec : -1;
        }

        internal static Hit Decode(AdkDocument document, double[] v, int at)
        {
            // A negative slot means no layer. Otherwise a live wrapper for the record is reused if
            // the document has one, and a new AdkLayer is made if not.
            Layer layer = v[at + 5] < 0 ? null : document.Live<AdkLayer>((ulong)v[at + 5]) ?? new AdkLayer(document, document, (ulong)v[at + 5]);
            Obj obj = v[at + 6] < 0 ? null : RecordWrappers.Obj(document, (ulong)v[at + 6]);
            Primitive prim = v[at + 7] < 0 ? null : RecordWrappers.Primitive(document, (ulong)v[at + 7]);
            // The arc is not stored, so a decoded hit carries default(Arc). The index, snap type,
            // geometry and justification are cast back from their stored doubles.
            return new Hit(document.Document, (HitGeometry)(int)v[at], (SnapType)(int)v[at + 1], new Point(v[at + 2], v[at + 3], v[at + 4]),
                default(Arc), layer, obj, prim, (int)v[at + 8], v[at + 9], (Justification)(int)v[at + 10]);
        }
    }

    internal partial class AdkDoubleAttributeDatum
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string MnemonicName { get { return m_document.GetText(m_rec, "mnemonic"); } }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        /// <summary>
        /// Copies the record, with its values, under parentRec in the target document and wraps the
        /// copy. This datum keeps its own record unchanged.
        /// </summary>
        public virtual AttributeDatum createHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            return new AdkDoubleAttributeDatum(document, parent, document.CopyRecord(m_document, m_rec, parentRec, 0));
        }

        /// <summary>
        /// Moves rather than copies. The record may get a new number when it crosses documents, so
        /// the record, document and parent fields are all reassigned to follow it.
        /// </summary>
        public virtual void adoptHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            m_rec = DatumRecords.Move(m_document, m_rec, document, parentRec);
            m_document = document;
            m_parent = parent;
        }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        void ReleaseNative() { }

        /// <summary>
        /// Doubles are stored unchanged. The other numeric kinds differ from this one only in this
        /// conversion pair.
        /// </summary>
        static double toStored(double v) { return v; }
        static double fromStored(double s) { return s; }

        /// <summary>
        /// Each access re-reads the field, so Count reflects changes made to the same record
        /// through other wrappers.
        /// </summary>
        public override int Count { get { return DatumRecords.Values(m_document, m_rec).Count; } }

        public override double this[int index]
        {
            get { return DatumRecords.Get(m_document, m_rec, index, fromStored); }
            set { DatumRecords.Set(m_document, m_rec, index, toStored(value)); }
        }

        public override int Add(double value) { return DatumRecords.Add(m_document, m_rec, toStored(value)); }

        /// <summary>
        /// Writes an empty list. The record itself stays, together with its mnemonic and type.
        /// </summary>
        public override void Clear() { DatumRecords.Store(m_document, m_rec, new List<double>()); }

        public override bool Contains(double value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index) { DatumRecords.CopyTo(m_document, m_rec, array, index, fromStored); }

        /// <summary>
        /// Uses exact == on the converted value, so a NaN argument never matches anything.
        /// </summary>
        public override int IndexOf(double value) { return DatumRecords.IndexOf(m_document, m_rec, stored => fromStored(stored) == value); }

        public override void Insert(int index, double value) { DatumRecords.Insert(m_document, m_rec, index, toStored(value)); }

        /// <summary>
        /// Removes only the first match. A value that is absent leaves the list as it was.
        /// </summary>
        public override void Remove(double value)
        {
            int i = IndexOf(value);
            if (i >= 0)
                RemoveAt(i);
        }

        public override void RemoveAt(int index) { DatumRecords.RemoveAt(m_document, m_rec, index); }
    }

    sealed partial class AdkDoubleAttributeDatumEnumerator
    {
        /// <summary>
        /// The datum's indexer checks the position. Its ArgumentOutOfRangeException, raised before
        /// the first MoveNext or past the end, is rethrown as InvalidOperationException as
        /// IEnumerator expects.
        /// </summary>
        public object Current
        {
            get
            {
                try { return m_datum[m_index]; }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }

        /// <summary>
        /// The index stops at count, so calls after the end keep returning false without advancing
        /// further. Count is re-read on each call.
        /// </summary>
        public bool MoveNext()
        {
            int count = m_datum.Count;
            if (m_index < count)
                m_index = m_index + 1;
            return m_index < count;
        }

        /// <summary>
        /// -1 is the position before the first element, which is what the next MoveNext steps off
        /// from.
        /// </summary>
        public void Reset() { m_index = -1; }
    }

    partial class AdkDoubleAttributeDatumFree
    {
        /// <summary>
        /// Read straight from the native copy's mnemonic pointer as a UTF-16 string that ends at
        /// the first null character.
        /// </summary>
        public override unsafe string MnemonicName { get { return Marshal.PtrToStringUni(m_attp->mnemonic); } }

        /// <summary>Frees the native copy of the attribute.</summary>
        unsafe void ReleaseNative()
        {
            // The field is cleared before freeing, so a second call finds null and does not free
            // the same block twice.
            KRAttribute* attp = m_attp;
            m_attp = null;
            if (attp != null)
            {
                // The GC is told that allocSize bytes are released while allocSize can still be
                // read, before FreeAttribute releases the block that holds it.
                GC.RemoveMemoryPressure((long)attp->allocSize);
                AdkNative.FreeAttribute(attp);
            }
        }
    }

    internal partial class AdkSingleAttributeDatum
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string MnemonicName { get { return m_document.GetText(m_rec, "mnemonic"); } }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        /// <summary>
        /// The copy carries the stored doubles across unchanged, so no float rounding happens when
        /// copying.
        /// </summary>
        public virtual AttributeDatum createHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            return new AdkSingleAttributeDatum(document, parent, document.CopyRecord(m_document, m_rec, parentRec, 0));
        }

        /// <summary>
        /// After the move, m_rec may differ from its earlier value, and record numbers saved from
        /// before the move no longer name this datum.
        /// </summary>
        public virtual void adoptHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            m_rec = DatumRecords.Move(m_document, m_rec, document, parentRec);
            m_document = document;
            m_parent = parent;
        }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        void ReleaseNative() { }

        /// <summary>
        /// Widening a float to a double is exact, so the stored number equals the float.
        /// </summary>
        static double toStored(float v) { return v; }
        /// <summary>
        /// Narrowing rounds to the nearest float. A stored double written by other code, such as
        /// 0.1, reads back as 0.1f.
        /// </summary>
        static float fromStored(double s) { return (float)s; }

        public override int Count { get { return DatumRecords.Values(m_document, m_rec).Count; } }

        public override float this[int index]
        {
            get { return DatumRecords.Get(m_document, m_rec, index, fromStored); }
            set { DatumRecords.Set(m_document, m_rec, index, toStored(value)); }
        }

        public override int Add(float value) { return DatumRecords.Add(m_document, m_rec, toStored(value)); }

        public override void Clear() { DatumRecords.Store(m_document, m_rec, new List<double>()); }

        public override bool Contains(float value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index) { DatumRecords.CopyTo(m_document, m_rec, array, index, fromStored); }

        /// <summary>
        /// The comparison is done in float after narrowing, so any stored double that rounds to the
        /// value matches.
        /// </summary>
        public override int IndexOf(float value) { return DatumRecords.IndexOf(m_document, m_rec, stored => fromStored(stored) == value); }

        public override void Insert(int index, float value) { DatumRecords.Insert(m_document, m_rec, index, toStored(value)); }

        public override void Remove(float value)
        {
            int i = IndexOf(value);
            if (i >= 0)
                RemoveAt(i);
        }

        public override void RemoveAt(int index) { DatumRecords.RemoveAt(m_document, m_rec, index); }
    }

    sealed partial class AdkSingleAttributeDatumEnumerator
    {
        /// <summary>
        /// Current boxes the float returned by the indexer, and range errors surface as
        /// InvalidOperationException.
        /// </summary>
        public object Current
        {
            get
            {
                try { return m_datum[m_index]; }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }

        /// <summary>
        /// With an empty datum, the first call moves m_index from -1 to 0 and returns false,
        /// because 0 &lt; 0 fails.
        /// </summary>
        public bool MoveNext()
        {
            int count = m_datum.Count;
            if (m_index < count)
                m_index = m_index + 1;
            return m_index < count;
        }

        public void Reset() { m_index = -1; }
    }

    partial class AdkSingleAttributeDatumFree
    {
        public override unsafe string MnemonicName { get { return Marshal.PtrToStringUni(m_attp->mnemonic); } }

        /// <summary>Frees the native copy of the attribute.</summary>
        unsafe void ReleaseNative()
        {
            // Release order is clear the field, tell the GC, then free, as for the other Free
            // kinds.
            KRAttribute* attp = m_attp;
            m_attp = null;
            if (attp != null)
            {
                GC.RemoveMemoryPressure((long)attp->allocSize);
                AdkNative.FreeAttribute(attp);
            }
        }
    }

    internal partial class AdkIntegerAttributeDatum
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string MnemonicName { get { return m_document.GetText(m_rec, "mnemonic"); } }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        public virtual AttributeDatum createHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            return new AdkIntegerAttributeDatum(document, parent, document.CopyRecord(m_document, m_rec, parentRec, 0));
        }

        public virtual void adoptHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            m_rec = DatumRecords.Move(m_document, m_rec, document, parentRec);
            m_document = document;
            m_parent = parent;
        }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        void ReleaseNative() { }

        /// <summary>
        /// Every int is exactly representable as a double, so storing loses nothing.
        /// </summary>
        static double toStored(int v) { return v; }
        /// <summary>
        /// The cast truncates toward zero: a stored 2.9 written by other code reads as 2, and -2.9
        /// reads as -2.
        /// </summary>
        static int fromStored(double s) { return (int)s; }

        public override int Count { get { return DatumRecords.Values(m_document, m_rec).Count; } }

        public override int this[int index]
        {
            get { return DatumRecords.Get(m_document, m_rec, index, fromStored); }
            set { DatumRecords.Set(m_document, m_rec, index, toStored(value)); }
        }

        /// <summary>
        /// Returns the index of the appended value, which is one less than the new count.
        /// </summary>
        public override int Add(int value) { return DatumRecords.Add(m_document, m_rec, toStored(value)); }

        public override void Clear() { DatumRecords.Store(m_document, m_rec, new List<double>()); }

        public override bool Contains(int value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index) { DatumRecords.CopyTo(m_document, m_rec, array, index, fromStored); }

        /// <summary>
        /// Matches any stored number that truncates to the value, so a stored 3 and a stored 3.5
        /// both match 3.
        /// </summary>
        public override int IndexOf(int value) { return DatumRecords.IndexOf(m_document, m_rec, stored => fromStored(stored) == value); }

        public override void Insert(int index, int value) { DatumRecords.Insert(m_document, m_rec, index, toStored(value)); }

        public override void Remove(int value)
        {
            int i = IndexOf(value);
            if (i >= 0)
                RemoveAt(i);
        }

        public override void RemoveAt(int index) { DatumRecords.RemoveAt(m_document, m_rec, index); }
    }

    sealed partial class AdkIntegerAttributeDatumEnumerator
    {
        public object Current
        {
            get
            {
                // Current boxes the int that the indexer reads at m_index.
                try { return m_datum[m_index]; }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }

        /// <summary>
        /// Count is re-read at each step, so removing elements during enumeration shortens the walk
        /// instead of failing.
        /// </summary>
        public bool MoveNext()
        {
            int count = m_datum.Count;
            if (m_index < count)
                m_index = m_index + 1;
            return m_index < count;
        }

        public void Reset() { m_index = -1; }
    }

    partial class AdkIntegerAttributeDatumFree
    {
        public override unsafe string MnemonicName { get { return Marshal.PtrToStringUni(m_attp->mnemonic); } }

        /// <summary>Frees the native copy of the attribute.</summary>
        unsafe void ReleaseNative()
        {
            // The pointer is taken and the field cleared before any native call.
            KRAttribute* attp = m_attp;
            m_attp = null;
            if (attp != null)
            {
                GC.RemoveMemoryPressure((long)attp->allocSize);
                AdkNative.FreeAttribute(attp);
            }
        }
    }

    internal partial class AdkEnumerationAttributeDatum
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string MnemonicName { get { return m_document.GetText(m_rec, "mnemonic"); } }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        public virtual AttributeDatum createHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            return new AdkEnumerationAttributeDatum(document, parent, document.CopyRecord(m_document, m_rec, parentRec, 0));
        }

        public virtual void adoptHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            m_rec = DatumRecords.Move(m_document, m_rec, document, parentRec);
            m_document = document;
            m_parent = parent;
        }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        void ReleaseNative() { }

        /// <summary>
        /// Enumeration values are kept as their integer numbers, the same way as the integer kind.
        /// </summary>
        static double toStored(int v) { return v; }
        /// <summary>
        /// A truncating cast, as for integers, so the fractional part of any stored number is
        /// dropped.
        /// </summary>
        static int fromStored(double s) { return (int)s; }

        public override int Count { get { return DatumRecords.Values(m_document, m_rec).Count; } }

        public override int this[int index]
        {
            get { return DatumRecords.Get(m_document, m_rec, index, fromStored); }
            set { DatumRecords.Set(m_document, m_rec, index, toStored(value)); }
        }

        public override int Add(int value) { return DatumRecords.Add(m_document, m_rec, toStored(value)); }

        public override void Clear() { DatumRecords.Store(m_document, m_rec, new List<double>()); }

        public override bool Contains(int value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index) { DatumRecords.CopyTo(m_document, m_rec, array, index, fromStored); }

        /// <summary>
        /// Values are compared by their number, not by any name the value might have.
        /// </summary>
        public override int IndexOf(int value) { return DatumRecords.IndexOf(m_document, m_rec, stored => fromStored(stored) == value); }

        public override void Insert(int index, int value) { DatumRecords.Insert(m_document, m_rec, index, toStored(value)); }

        public override void Remove(int value)
        {
            int i = IndexOf(value);
            if (i >= 0)
                RemoveAt(i);
        }

        public override void RemoveAt(int index) { DatumRecords.RemoveAt(m_document, m_rec, index); }
    }

    sealed partial class AdkEnumerationAttributeDatumEnumerator
    {
        public object Current
        {
            get
            {
                try { return m_datum[m_index]; }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }

        /// <summary>
        /// Steps once per call, stopping at the current count.
        /// </summary>
        public bool MoveNext()
        {
            int count = m_datum.Count;
            if (m_index < count)
                m_index = m_index + 1;
            return m_index < count;
        }

        public void Reset() { m_index = -1; }
    }

    partial class AdkEnumerationAttributeDatumFree
    {
        public override unsafe string MnemonicName { get { return Marshal.PtrToStringUni(m_attp->mnemonic); } }

        /// <summary>Frees the native copy of the attribute.</summary>
        unsafe void ReleaseNative()
        {
            // Clearing m_attp first leaves later reads of the field seeing null rather than a
            // freed block.
            KRAttribute* attp = m_attp;
            m_attp = null;
            if (attp != null)
            {
                GC.RemoveMemoryPressure((long)attp->allocSize);
                AdkNative.FreeAttribute(attp);
            }
        }
    }

    internal partial class AdkLengthAttributeDatum
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string MnemonicName { get { return m_document.GetText(m_rec, "mnemonic"); } }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        public virtual AttributeDatum createHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            return new AdkLengthAttributeDatum(document, parent, document.CopyRecord(m_document, m_rec, parentRec, 0));
        }

        public virtual void adoptHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            m_rec = DatumRecords.Move(m_document, m_rec, document, parentRec);
            m_document = document;
            m_parent = parent;
        }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        void ReleaseNative() { }

        /// <summary>
        /// Converts an API value to stored units by dividing by 0.0001, so 0.25 becomes 2500.
        /// </summary>
        static double toStored(double v) { return v / 0.0001; }
        /// <summary>
        /// Converts back by multiplying: a stored 2500 times 0.0001 gives 0.25, within double
        /// rounding.
        /// </summary>
        static double fromStored(double s) { return s * 0.0001; }

        public override int Count { get { return DatumRecords.Values(m_document, m_rec).Count; } }

        public override double this[int index]
        {
            get { return DatumRecords.Get(m_document, m_rec, index, fromStored); }
            set { DatumRecords.Set(m_document, m_rec, index, toStored(value)); }
        }

        public override int Add(double value) { return DatumRecords.Add(m_document, m_rec, toStored(value)); }

        public override void Clear() { DatumRecords.Store(m_document, m_rec, new List<double>()); }

        public override bool Contains(double value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index) { DatumRecords.CopyTo(m_document, m_rec, array, index, fromStored); }

        /// <summary>
        /// Each stored number is converted back to API units before it is compared with the value
        /// as given.
        /// </summary>
        public override int IndexOf(double value) { return DatumRecords.IndexOf(m_document, m_rec, stored => fromStored(stored) == value); }

        public override void Insert(int index, double value) { DatumRecords.Insert(m_document, m_rec, index, toStored(value)); }

        public override void Remove(double value)
        {
            int i = IndexOf(value);
            if (i >= 0)
                RemoveAt(i);
        }

        public override void RemoveAt(int index) { DatumRecords.RemoveAt(m_document, m_rec, index); }
    }

    sealed partial class AdkLengthAttributeDatumEnumerator
    {
        /// <summary>
        /// Values come back in API units, because the indexer applies fromStored.
        /// </summary>
        public object Current
        {
            get
            {
                try { return m_datum[m_index]; }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }

        public bool MoveNext()
        {
            int count = m_datum.Count;
            if (m_index < count)
                m_index = m_index + 1;
            return m_index < count;
        }

        public void Reset() { m_index = -1; }
    }

    partial class AdkLengthAttributeDatumFree
    {
        public override unsafe string MnemonicName { get { return Marshal.PtrToStringUni(m_attp->mnemonic); } }

        /// <summary>Frees the native copy of the attribute.</summary>
        unsafe void ReleaseNative()
        {
            // The same clear, unregister and free sequence as the other Free kinds.
            KRAttribute* attp = m_attp;
            m_attp = null;
            if (attp != null)
            {
                GC.RemoveMemoryPressure((long)attp->allocSize);
                AdkNative.FreeAttribute(attp);
            }
        }
    }

    internal partial class AdkAreaAttributeDatum
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string MnemonicName { get { return m_document.GetText(m_rec, "mnemonic"); } }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        public virtual AttributeDatum createHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            return new AdkAreaAttributeDatum(document, parent, document.CopyRecord(m_document, m_rec, parentRec, 0));
        }

        public virtual void adoptHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            m_rec = DatumRecords.Move(m_document, m_rec, document, parentRec);
            m_document = document;
            m_parent = parent;
        }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        void ReleaseNative() { }

        /// <summary>
        /// Divides by 1e-08, so an area of 2 is stored as 2e8.
        /// </summary>
        static double toStored(double v) { return v / 1e-08; }
        /// <summary>
        /// Multiplies back: 2e8 times 1e-08 gives 2.
        /// </summary>
        static double fromStored(double s) { return s * 1e-08; }

        public override int Count { get { return DatumRecords.Values(m_document, m_rec).Count; } }

        public override double this[int index]
        {
            get { return DatumRecords.Get(m_document, m_rec, index, fromStored); }
            set { DatumRecords.Set(m_document, m_rec, index, toStored(value)); }
        }

        /// <summary>
        /// Appends the converted value and returns its index.
        /// </summary>
        public override int Add(double value) { return DatumRecords.Add(m_document, m_rec, toStored(value)); }

        public override void Clear() { DatumRecords.Store(m_document, m_rec, new List<double>()); }

        public override bool Contains(double value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index) { DatumRecords.CopyTo(m_document, m_rec, array, index, fromStored); }

        public override int IndexOf(double value) { return DatumRecords.IndexOf(m_document, m_rec, stored => fromStored(stored) == value); }

        public override void Insert(int index, double value) { DatumRecords.Insert(m_document, m_rec, index, toStored(value)); }

        public override void Remove(double value)
        {
            int i = IndexOf(value);
            if (i >= 0)
                RemoveAt(i);
        }

        public override void RemoveAt(int index) { DatumRecords.RemoveAt(m_document, m_rec, index); }
    }

    sealed partial class AdkAreaAttributeDatumEnumerator
    {
        /// <summary>
        /// Current reads through the area indexer, so the values it returns are already converted
        /// from stored units.
        /// </summary>
        public object Current
        {
            get
            {
                try { return m_datum[m_index]; }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }

        public bool MoveNext()
        {
            int count = m_datum.Count;
            if (m_index < count)
                m_index = m_index + 1;
            return m_index < count;
        }

        public void Reset() { m_index = -1; }
    }

    partial class AdkAreaAttributeDatumFree
    {
        public override unsafe string MnemonicName { get { return Marshal.PtrToStringUni(m_attp->mnemonic); } }

        /// <summary>Frees the native copy of the attribute.</summary>
        unsafe void ReleaseNative()
        {
            // The pointer is nulled before FreeAttribute, so a repeated release does nothing.
            KRAttribute* attp = m_attp;
            m_attp = null;
            if (attp != null)
            {
                GC.RemoveMemoryPressure((long)attp->allocSize);
                AdkNative.FreeAttribute(attp);
            }
        }
    }

    internal partial class AdkVolumeAttributeDatum
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string MnemonicName { get { return m_document.GetText(m_rec, "mnemonic"); } }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        public virtual AttributeDatum createHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            return new AdkVolumeAttributeDatum(document, parent, document.CopyRecord(m_document, m_rec, parentRec, 0));
        }

        public virtual void adoptHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            m_rec = DatumRecords.Move(m_document, m_rec, document, parentRec);
            m_document = document;
            m_parent = parent;
        }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        void ReleaseNative() { }

        /// <summary>
        /// Divides by 1e-12, so a volume of 3 is stored as 3e12.
        /// </summary>
        static double toStored(double v) { return v / 1e-12; }
        /// <summary>
        /// Multiplies back: 3e12 times 1e-12 gives 3.
        /// </summary>
        static double fromStored(double s) { return s * 1e-12; }

        public override int Count { get { return DatumRecords.Values(m_document, m_rec).Count; } }

        public override double this[int index]
        {
            get { return DatumRecords.Get(m_document, m_rec, index, fromStored); }
            set { DatumRecords.Set(m_document, m_rec, index, toStored(value)); }
        }

        public override int Add(double value) { return DatumRecords.Add(m_document, m_rec, toStored(value)); }

        public override void Clear() { DatumRecords.Store(m_document, m_rec, new List<double>()); }

        public override bool Contains(double value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index) { DatumRecords.CopyTo(m_document, m_rec, array, index, fromStored); }

        public override int IndexOf(double value) { return DatumRecords.IndexOf(m_document, m_rec, stored => fromStored(stored) == value); }

        public override void Insert(int index, double value) { DatumRecords.Insert(m_document, m_rec, index, toStored(value)); }

        public override void Remove(double value)
        {
            int i = IndexOf(value);
            if (i >= 0)
                RemoveAt(i);
        }

        public override void RemoveAt(int index) { DatumRecords.RemoveAt(m_document, m_rec, index); }
    }

    sealed partial class AdkVolumeAttributeDatumEnumerator
    {
        public object Current
        {
            get
            {
                try { return m_datum[m_index]; }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }

        public bool MoveNext()
        {
            int count = m_datum.Count;
            if (m_index < count)
                m_index = m_index + 1;
            return m_index < count;
        }

        public void Reset() { m_index = -1; }
    }

    partial class AdkVolumeAttributeDatumFree
    {
        public override unsafe string MnemonicName { get { return Marshal.PtrToStringUni(m_attp->mnemonic); } }

        /// <summary>Frees the native copy of the attribute.</summary>
        unsafe void Cleanup()
        {
            // Does the same work as ReleaseNative in the other Free kinds: clear the field, then
            // unregister the memory and free the block.
            KRAttribute* attp = m_attp;
            m_attp = null;
            if (attp != null)
            {
                GC.RemoveMemoryPressure((long)attp->allocSize);
                AdkNative.FreeAttribute(attp);
            }
        }
    }

    internal partial class AdkDateAttributeDatum
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string MnemonicName { get { return m_document.GetText(m_rec, "mnemonic"); } }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        public virtual AttributeDatum createHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            return new AdkDateAttributeDatum(document, parent, document.CopyRecord(m_document, m_rec, parentRec, 0));
        }

        public virtual void adoptHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            m_rec = DatumRecords.Move(m_document, m_rec, document, parentRec);
            m_document = document;
            m_parent = parent;
        }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        void Cleanup() { }

        /// <summary>
        /// Stores whole and fractional days since Epoch: noon on 18 November 1858 is stored as 1.5,
        /// and dates before Epoch give negative numbers. Subtraction ignores the value's Kind, so
        /// the Kind is not stored.
        /// </summary>
        static double toStored(DateTime v) { return (v - DatumRecords.Epoch).TotalDays; }
        /// <summary>
        /// AddDays rebuilds the DateTime with Epoch's Unspecified Kind. It throws
        /// ArgumentOutOfRangeException if the result falls outside DateTime's range.
        /// </summary>
        static DateTime fromStored(double s) { return DatumRecords.Epoch.AddDays(s); }

        public override int Count { get { return DatumRecords.Values(m_document, m_rec).Count; } }

        public override DateTime this[int index]
        {
            get { return DatumRecords.Get(m_document, m_rec, index, fromStored); }
            set { DatumRecords.Set(m_document, m_rec, index, toStored(value)); }
        }

        public override int Add(DateTime value) { return DatumRecords.Add(m_document, m_rec, toStored(value)); }

        public override void Clear() { DatumRecords.Store(m_document, m_rec, new List<double>()); }

        public override bool Contains(DateTime value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index) { DatumRecords.CopyTo(m_document, m_rec, array, index, fromStored); }

        /// <summary>
        /// Matches by DateTime equality, which compares ticks only, after the stored number has
        /// been converted back to a date.
        /// </summary>
        public override int IndexOf(DateTime value) { return DatumRecords.IndexOf(m_document, m_rec, stored => fromStored(stored) == value); }

        public override void Insert(int index, DateTime value) { DatumRecords.Insert(m_document, m_rec, index, toStored(value)); }

        public override void Remove(DateTime value)
        {
            int i = IndexOf(value);
            if (i >= 0)
                RemoveAt(i);
        }

        public override void RemoveAt(int index) { DatumRecords.RemoveAt(m_document, m_rec, index); }
    }

    sealed partial class AdkDateAttributeDatumEnumerator
    {
        public object Current
        {
            get
            {
                // An out-of-range DateTime from AddDays also surfaces here as
                // InvalidOperationException.
                try { return m_datum[m_index]; }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }

        public bool MoveNext()
        {
            int count = m_datum.Count;
            if (m_index < count)
                m_index = m_index + 1;
            return m_index < count;
        }

        public void Reset() { m_index = -1; }
    }

    partial class AdkDateAttributeDatumFree
    {
        public override unsafe string MnemonicName { get { return Marshal.PtrToStringUni(m_attp->mnemonic); } }

        /// <summary>Frees the native copy of the attribute.</summary>
        unsafe void Cleanup()
        {
            // The same ordered release as the other Free kinds, so the native block is freed at
            // most once.
            KRAttribute* attp = m_attp;
            m_attp = null;
            if (attp != null)
            {
                GC.RemoveMemoryPressure((long)attp->allocSize);
                AdkNative.FreeAttribute(attp);
            }
        }
    }

    internal partial class AdkTextAttributeDatum
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string MnemonicName { get { return m_document.GetText(m_rec, "mnemonic"); } }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        public virtual AttributeDatum createHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            return new AdkTextAttributeDatum(document, parent, document.CopyRecord(m_document, m_rec, parentRec, 0));
        }

        public virtual void adoptHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            m_rec = DatumRecords.Move(m_document, m_rec, document, parentRec);
            m_document = document;
            m_parent = parent;
        }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        void ReleaseNative() { }

        /// <summary>
        /// Counts the stored lines. An empty field gives 0.
        /// </summary>
        public override int Count { get { return DatumRecords.Texts(m_document, m_rec).Count; } }

        /// <summary>The texts as one, a line each.</summary>
        public override string Text
        {
            // The texts are joined with \n, so the texts "a" and "b" read as "a\nb".
            get { return string.Join("\n", DatumRecords.Texts(m_document, m_rec)); }
            // Setting splits on \n into one element per line and replaces all texts. Null clears
            // them, while an empty string stores one empty element.
            set { DatumRecords.Store(m_document, m_rec, new List<string>(value == null ? new string[0] : value.Split('\n'))); }
        }

        public override string this[int index]
        {
            get
            {
                // Reads the whole list to check the index and then picks one element from it.
                List<string> texts = DatumRecords.Texts(m_document, m_rec);
                DatumRecords.Check(index, texts.Count);
                return texts[index];
            }
            set
            {
                List<string> texts = DatumRecords.Texts(m_document, m_rec);
                DatumRecords.Check(index, texts.Count);
                texts[index] = value;
                DatumRecords.Store(m_document, m_rec, texts);
            }
        }

        /// <summary>
        /// Appends to the end and returns the new element's index.
        /// </summary>
        public override int Add(string value)
        {
            List<string> texts = DatumRecords.Texts(m_document, m_rec);
            texts.Add(value);
            DatumRecords.Store(m_document, m_rec, texts);
            return texts.Count - 1;
        }

        public override void Clear() { DatumRecords.Store(m_document, m_rec, new List<string>()); }

        public override bool Contains(string value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index)
        {
            List<string> texts = DatumRecords.Texts(m_document, m_rec);
            for (int i = 0; i < texts.Count; i++)
                array.SetValue(texts[i], index + i);
        }

        /// <summary>
        /// List.IndexOf uses ordinal string equality, so case matters and the first match wins.
        /// </summary>
        public override int IndexOf(string value) { return DatumRecords.Texts(m_document, m_rec).IndexOf(value); }

        public override void Insert(int index, string value)
        {
            List<string> texts = DatumRecords.Texts(m_document, m_rec);
            // Passing count + 1 lets the new text go at the end.
            DatumRecords.Check(index, texts.Count + 1);
            texts.Insert(index, value);
            DatumRecords.Store(m_document, m_rec, texts);
        }

        public override void Remove(string value)
        {
            int i = IndexOf(value);
            if (i >= 0)
                RemoveAt(i);
        }

        public override void RemoveAt(int index)
        {
            List<string> texts = DatumRecords.Texts(m_document, m_rec);
            DatumRecords.Check(index, texts.Count);
            texts.RemoveAt(index);
            DatumRecords.Store(m_document, m_rec, texts);
        }
    }

    sealed partial class AdkTextAttributeDatumEnumerator
    {
        /// <summary>
        /// Current returns the string the indexer reads at m_index.
        /// </summary>
        public object Current
        {
            get
            {
                try { return m_datum[m_index]; }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }

        public bool MoveNext()
        {
            int count = m_datum.Count;
            if (m_index < count)
                m_index = m_index + 1;
            return m_index < count;
        }

        public void Reset() { m_index = -1; }
    }

    partial class AdkTextAttributeDatumFree
    {
        public override unsafe string MnemonicName { get { return Marshal.PtrToStringUni(m_attp->mnemonic); } }

        /// <summary>Frees the native copy of the attribute.</summary>
        unsafe void ReleaseNative()
        {
            // The field is nulled before the native free, so the block is released only once.
            KRAttribute* attp = m_attp;
            m_attp = null;
            if (attp != null)
            {
                GC.RemoveMemoryPressure((long)attp->allocSize);
                AdkNative.FreeAttribute(attp);
            }
        }
    }

    sealed partial class AdkTextAttributeDatumFreeEnumerator
    {
        public unsafe object Current
        {
            get
            {
                // Reads element m_index from the native copy through Module1.bpt. An
                // ArgumentOutOfRangeException from that read becomes InvalidOperationException.
                try { return Module1.bpt(m_datum.m_attp, m_index); }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }
    }

    internal partial class AdkUrlAttributeDatum
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string MnemonicName { get { return m_document.GetText(m_rec, "mnemonic"); } }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        public virtual AttributeDatum createHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            return new AdkUrlAttributeDatum(document, parent, document.CopyRecord(m_document, m_rec, parentRec, 0));
        }

        public virtual void adoptHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            m_rec = DatumRecords.Move(m_document, m_rec, document, parentRec);
            m_document = document;
            m_parent = parent;
        }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        void Cleanup() { }

        /// <summary>
        /// URLs are a list of strings in the same "texts" field as text data, and each change
        /// rewrites the whole list in the same way.
        /// </summary>
        public override int Count { get { return DatumRecords.Texts(m_document, m_rec).Count; } }

        public override string this[int index]
        {
            get
            {
                List<string> texts = DatumRecords.Texts(m_document, m_rec);
                DatumRecords.Check(index, texts.Count);
                return texts[index];
            }
            set
            {
                List<string> texts = DatumRecords.Texts(m_document, m_rec);
                DatumRecords.Check(index, texts.Count);
                texts[index] = value;
                DatumRecords.Store(m_document, m_rec, texts);
            }
        }

        public override int Add(string value)
        {
            List<string> texts = DatumRecords.Texts(m_document, m_rec);
            texts.Add(value);
            DatumRecords.Store(m_document, m_rec, texts);
            return texts.Count - 1;
        }

        public override void Clear() { DatumRecords.Store(m_document, m_rec, new List<string>()); }

        public override bool Contains(string value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index)
        {
            List<string> texts = DatumRecords.Texts(m_document, m_rec);
            for (int i = 0; i < texts.Count; i++)
                array.SetValue(texts[i], index + i);
        }

        /// <summary>
        /// Ordinal equality, with the first occurrence returned.
        /// </summary>
        public override int IndexOf(string value) { return DatumRecords.Texts(m_document, m_rec).IndexOf(value); }

        public override void Insert(int index, string value)
        {
            List<string> texts = DatumRecords.Texts(m_document, m_rec);
            DatumRecords.Check(index, texts.Count + 1);
            texts.Insert(index, value);
            DatumRecords.Store(m_document, m_rec, texts);
        }

        public override void Remove(string value)
        {
            int i = IndexOf(value);
            if (i >= 0)
                RemoveAt(i);
        }

        public override void RemoveAt(int index)
        {
            List<string> texts = DatumRecords.Texts(m_document, m_rec);
            DatumRecords.Check(index, texts.Count);
            texts.RemoveAt(index);
            DatumRecords.Store(m_document, m_rec, texts);
        }
    }

    sealed partial class AdkUrlAttributeDatumEnumerator
    {
        public object Current
        {
            get
            {
                try { return m_datum[m_index]; }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }

        public bool MoveNext()
        {
            int count = m_datum.Count;
            if (m_index < count)
                m_index = m_index + 1;
            return m_index < count;
        }

        public void Reset() { m_index = -1; }
    }

    partial class AdkUrlAttributeDatumFree
    {
        public override unsafe string MnemonicName { get { return Marshal.PtrToStringUni(m_attp->mnemonic); } }

        /// <summary>Frees the native copy of the attribute.</summary>
        unsafe void Cleanup()
        {
            // The same release sequence, named Cleanup here.
            KRAttribute* attp = m_attp;
            m_attp = null;
            if (attp != null)
            {
                GC.RemoveMemoryPressure((long)attp->allocSize);
                AdkNative.FreeAttribute(attp);
            }
        }

        /// <summary>
        /// Contains, CopyTo and IndexOf are answered from the native copy through Module1 helpers
        /// rather than from a record.
        /// </summary>
        public override unsafe bool Contains(string value) { return Module1.bpv(m_attp, value); }

        public override unsafe void CopyTo(Array array, int index) { Module1.bpw(m_attp, array, index); }

        public override unsafe int IndexOf(string value) { return Module1.bpx(m_attp, value); }
    }

    sealed partial class AdkUrlAttributeDatumFreeEnumerator
    {
        public unsafe object Current
        {
            get
            {
                // The same wrapping of range errors as the record-backed enumerators.
                try { return Module1.bpt(m_datum.m_attp, m_index); }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }
    }

    internal partial class AdkLinkAttributeDatum
    {
        public override Document Document { get { return m_document.Document; } }

        public override bool IsDeleted { get { return m_document.IsDeletedRecord(m_rec); } }

        public override string MnemonicName { get { return m_document.GetText(m_rec, "mnemonic"); } }

        public override void Delete() { m_document.DeleteRecord(m_rec); }

        public virtual AttributeDatum createHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            return new AdkLinkAttributeDatum(document, parent, document.CopyRecord(m_document, m_rec, parentRec, 0));
        }

        public virtual void adoptHelper(AdkDocument document, IAttributed parent, ulong parentRec)
        {
            m_rec = DatumRecords.Move(m_document, m_rec, document, parentRec);
            m_document = document;
            m_parent = parent;
        }

        /// <summary>Nothing native is held per wrapper: the record stays in its drawing.</summary>
        void Cleanup() { }

        /// <summary>
        /// W numbers make up one link, and every link index is scaled by it, so link 2 starts at
        /// offset 2 * W.
        /// </summary>
        const int W = KRAttribute.LinkWidth;

        /// <summary>
        /// Integer division by W: a field of 3 * W numbers holds three links.
        /// </summary>
        public override int Count { get { return DatumRecords.Values(m_document, m_rec).Count / W; } }

        public override Hit this[int index]
        {
            get
            {
                // Decode starts at index * W in the whole array and reads that link's slots.
                List<double> values = DatumRecords.Values(m_document, m_rec);
                DatumRecords.Check(index, values.Count / W);
                return DatumRecords.Decode(m_document, values.ToArray(), index * W);
            }
            set
            {
                // Replaces the link's W numbers in place. RemoveRange followed by InsertRange at
                // the same offset keeps the other links in order.
                List<double> values = DatumRecords.Values(m_document, m_rec);
                DatumRecords.Check(index, values.Count / W);
                values.RemoveRange(index * W, W);
                values.InsertRange(index * W, DatumRecords.Encode(value));
                DatumRecords.Store(m_document, m_rec, values);
            }
        }

        public override int Add(Hit value)
        {
            List<double> values = DatumRecords.Values(m_document, m_rec);
            // Appends the encoded numbers. The new link's index is the new link count less one.
            values.AddRange(DatumRecords.Encode(value));
            DatumRecords.Store(m_document, m_rec, values);
            return values.Count / W - 1;
        }

        public override void Clear() { DatumRecords.Store(m_document, m_rec, new List<double>()); }

        public override bool Contains(Hit value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index)
        {
            // Decodes link by link through the indexer, which re-reads the field for each element.
            for (int i = 0; i < Count; i++)
                array.SetValue(this[i], index + i);
        }

        /// <summary>The first link to the same place, by the same geometry, or -1.</summary>
        public override int IndexOf(Hit value)
        {
            // Compares encoded forms, so two links match only when their geometry flags, snap
            // type, position, records, index, distance and justification are all equal.
            List<double> values = DatumRecords.Values(m_document, m_rec);
            double[] wanted = DatumRecords.Encode(value);
            // Steps W numbers at a time, and i / W turns the matching offset back into a link
            // index.
            for (int i = 0; i + W <= values.Count; i += W)
                if (sameAt(values, i, wanted))
                    return i / W;
            return -1;
        }

        static bool sameAt(List<double> values, int at, double[] wanted)
        {
            // Uses exact == for each number, so one differing slot rejects the link.
            for (int k = 0; k < W; k++)
                if (values[at + k] != wanted[k])
                    return false;
            return true;
        }

        public override void Insert(int index, Hit value)
        {
            List<double> values = DatumRecords.Values(m_document, m_rec);
            // Passing count + 1 allows inserting after the last link, and InsertRange at index * W
            // shifts later links up by W.
            DatumRecords.Check(index, values.Count / W + 1);
            values.InsertRange(index * W, DatumRecords.Encode(value));
            DatumRecords.Store(m_document, m_rec, values);
        }

        public override void Remove(Hit value)
        {
            int i = IndexOf(value);
            if (i >= 0)
                RemoveAt(i);
        }

        public override void RemoveAt(int index)
        {
            List<double> values = DatumRecords.Values(m_document, m_rec);
            DatumRecords.Check(index, values.Count / W);
            values.RemoveRange(index * W, W);
            DatumRecords.Store(m_document, m_rec, values);
        }
    }

    sealed partial class AdkLinkAttributeDatumEnumerator
    {
        public object Current
        {
            get
            {
                // Current returns a freshly decoded Hit, built by the indexer for the position
                // m_index.
                try { return m_datum[m_index]; }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }

        public bool MoveNext()
        {
            int count = m_datum.Count;
            if (m_index < count)
                m_index = m_index + 1;
            return m_index < count;
        }

        public void Reset() { m_index = -1; }
    }

    partial class AdkLinkAttributeDatumFree
    {
        public override unsafe string MnemonicName { get { return Marshal.PtrToStringUni(m_attp->mnemonic); } }

        /// <summary>Frees the native copy of the attribute.</summary>
        unsafe void Cleanup()
        {
            // Clears, unregisters and frees, in that order, as in every Free kind.
            KRAttribute* attp = m_attp;
            m_attp = null;
            if (attp != null)
            {
                GC.RemoveMemoryPressure((long)attp->allocSize);
                AdkNative.FreeAttribute(attp);
            }
        }

        /// <summary>The index-th link, rebuilt from the native copy.</summary>
        unsafe Hit get(int index)
        {
            // Negative indexes are rejected first, and the ulong cast then compares the index
            // against the native count.
            if (index < 0 || (ulong)index >= m_attp->count)
                throw new ArgumentOutOfRangeException("index");
            var v = new double[KRAttribute.LinkWidth];
            for (int k = 0; k < v.Length; k++)
                v[k] = m_attp->element[index * v.Length + k];
            // Decode is given this datum's document, so the record slots resolve against that
            // document.
            return DatumRecords.Decode(m_document, v, 0);
        }

        public override bool Contains(Hit value) { return IndexOf(value) >= 0; }

        public override void CopyTo(Array array, int index)
        {
            // Relies on Count and the indexer as declared for this class, decoding one link at a
            // time.
            for (int i = 0; i < Count; i++)
                array.SetValue(this[i], index + i);
        }

        public override int IndexOf(Hit value)
        {
            // Each stored link is decoded and then re-encoded before SequenceEqual compares it
            // with the encoded value, so the match rule is the same as for the record-backed kind.
            double[] wanted = DatumRecords.Encode(value);
            for (int i = 0; i < Count; i++)
                if (System.Linq.Enumerable.SequenceEqual(DatumRecords.Encode(this[i]), wanted))
                    return i;
            return -1;
        }
    }

    sealed partial class AdkLinkAttributeDatumFreeEnumerator
    {
        public object Current
        {
            get
            {
                // The datum's indexer throws ArgumentOutOfRangeException for positions outside the
                // list, which is turned here into InvalidOperationException.
                try { return m_datum[m_index]; }
                catch (ArgumentOutOfRangeException e) { throw new InvalidOperationException("Attribute enumeration out of range", e); }
            }
        }
    }
}
