/*
 * Wraps native attribute records in .NET collection types. AdkAttributeDatumCollection lists the
 * attribute data of an IAttributed owner through an AttributeDatumEnumerator. Its static create
 * reads the type tag of a raw KRAttribute pointer and picks one of eleven Free wrapper classes.
 * Two wrapper families appear per value kind. The record-id classes hold a document, a parent and
 * a ulong record, and they report the document as SyncRoot. The Free classes in this file hold a
 * KRAttribute pointer, read every value through Module1 helpers, and throw NotSupportedException
 * from each mutating member.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using Dravarel.Adk;

namespace Dravarel.AdkImp {

	// class AdkAttributeDatumCollection

	internal sealed partial class AdkAttributeDatumCollection : AttributeDatumCollection {

		// constructor

		internal AdkAttributeDatumCollection(IAttributed attributed, IDocObject atdRec, [MarshalAs(UnmanagedType.U1)] bool includeProxies) {
			// The owner is kept so that SyncRoot, ToString and every enumerator built later can
			// reach it.
			this.m_attributed = attributed;
			this.m_ablRec = atdRec;
			// includeProxies is read only in GetEnumerator, which passes it on to each enumerator
			// this collection creates.
			this.m_includeProxies = includeProxies;
		}

		// GetEnumerator method

		public sealed override IEnumerator GetEnumerator() {
			// The owner is passed twice: once as the IAttributed and once, cast, as the
			// IDocObject. An owner that does not implement IDocObject makes this call throw
			// InvalidCastException. Each call returns a new enumerator, so separate loops never
			// share a position.
			IAttributed attributed = this.m_attributed;
			return new AttributeDatumEnumerator(attributed, (IDocObject)attributed, this.m_includeProxies);
		}

		// IsSynchronized property

		public override bool IsSynchronized {
			[return: MarshalAs(UnmanagedType.U1)]
			get {
				// Reports false; callers that need exclusive access lock SyncRoot, which is the
				// owner's document.
				return false;
			}
		}

		// SyncRoot property

		public override object SyncRoot {
			get {
				// The lock object is the document the owner belongs to, not this collection.
				return this.m_attributed.Document;
			}
		}

		// ToString method

		public sealed override string ToString() {
			string value = this.m_attributed.ToString();
			// Appends the owner's text in parentheses after the base text. For example, a base
			// text of "AdkAttributeDatumCollection" and an owner text of "Photo 3" give
			// "AdkAttributeDatumCollection (Photo 3)".
			return String.Format("{0} ({1})", base.ToString(), value);
		}

		/// <summary>
		/// Each Free wrapper keeps the rec pointer and reads through it later, so rec must stay
		/// valid for as long as the returned wrapper is used.
		/// </summary>
		internal static unsafe AttributeDatum create(AdkDocument document, IAttributed parent, KRAttribute* rec) {
			// The AttType that Module1.cqg reports for the record picks the wrapper. For example,
			// an eINTEGER record becomes an AdkIntegerAttributeDatumFree, whose constructor also
			// registers memory pressure.
			switch (Module1.cqg(rec)) {
			case AttType.eASCIISTR: return new AdkTextAttributeDatumFree(document, parent, rec);
			case AttType.eENUM: return new AdkEnumerationAttributeDatumFree(document, parent, rec);
			case AttType.eDOUBLE: return new AdkDoubleAttributeDatumFree(document, parent, rec);
			case AttType.eFLOAT: return new AdkSingleAttributeDatumFree(document, parent, rec);
			case AttType.eINTEGER: return new AdkIntegerAttributeDatumFree(document, parent, rec);
			case AttType.eLENGTH: return new AdkLengthAttributeDatumFree(document, parent, rec);
			case AttType.eAREA: return new AdkAreaAttributeDatumFree(document, parent, rec);
			case AttType.eVOLUME: return new AdkVolumeAttributeDatumFree(document, parent, rec);
			case AttType.eDATE: return new AdkDateAttributeDatumFree(document, parent, rec);
			case AttType.eURL: return new AdkUrlAttributeDatumFree(document, parent, rec);
			case AttType.eLINK: return new AdkLinkAttributeDatumFree(document, parent, rec);
			}
			// An AttType outside the eleven cases yields null, so callers must check the result
			// before using it.
			return null;
		}

		// fields

		private IAttributed m_attributed;
		private IDocObject m_ablRec;
		private bool m_includeProxies;

		// close of scope

	}

	// class AttributeDatumEnumerator

	internal sealed partial class AttributeDatumEnumerator : IEnumerator {

		// constructor

		internal AttributeDatumEnumerator(IAttributed attributed, IDocObject ablRec, [MarshalAs(UnmanagedType.U1)] bool includeProxies) {
			// Starting in state 0 means Current throws until m_state has been set to 1.
			this.m_state = 0;
			this.m_attributed = attributed;
			this.m_ablRec = ablRec;
			this.m_includeProxies = includeProxies;
		}

		// Current property

		public object Current {
			get {
				// Only state 1 counts as positioned on an element. Any other value, such as the
				// initial 0, makes Current throw InvalidOperationException rather than return
				// whatever m_cursor holds.
				if (1 != this.m_state)
					throw new InvalidOperationException("The attribute datum enumerator is positioned before the start or after the end");
				return this.m_cursor;
			}
		}

		// ToString method

		public sealed override string ToString() {
			// Uses the same format as the collection's ToString, naming the owner being
			// enumerated.
			string value = this.m_attributed.ToString();
			return String.Format("{0} ({1})", base.ToString(), value);
		}

		// fields

		private sbyte m_state;

		private IAttributed m_attributed;
		private IDocObject m_ablRec;
		private bool m_includeProxies;
		/// <summary>
		/// This is the datum that Current returns while m_state is 1.
		/// </summary>
		private AttributeDatum m_cursor;

		// close of scope

	}

	// class AdkTextAttributeDatum

	internal partial class AdkTextAttributeDatum : TextAttributeDatum, IAttributeDatumImp {

		// constructor

		internal AdkTextAttributeDatum(AdkDocument document, IAttributed parent, ulong rec) {
			// The document and the record number stored here together make up GetHashCode.
			this.m_document = document;
			this.m_parent = parent;
			this.m_rec = rec;
		}

		// Rec property

		[Browsable(false)]

		public virtual ulong Rec {
			get {
				return this.m_rec;
			}
			set {
				// Replacing Rec changes GetHashCode, so the record must not be changed while the
				// wrapper sits in a hash-based collection.
				this.m_rec = value;
			}
		}

		// AdkDocument property

		[Browsable(false)]

		public virtual AdkDocument AdkDocument {
			get {
				return this.m_document;
			}
		}

		// GetHashCode method

		public override int GetHashCode() {
			// XOR of the document hash and the record hash, so two wrappers for the same document
			// and record hash alike. Record 5 in two different documents differs only through the
			// document hash.
			return this.m_document.GetHashCode()
				^ this.m_rec.GetHashCode();
		}

		// IsSynchronized property

		public override bool IsSynchronized {
			[return: MarshalAs(UnmanagedType.U1)]
			get {
				// Reports false and points callers at the document, which SyncRoot returns.
				return false;
			}
		}

		// SyncRoot property

		public override object SyncRoot {
			get {
				return this.m_document;
			}
		}

		// Attributed property

		public override IAttributed Attributed {
			get {
				return this.m_parent;
			}
		}

		// GetEnumerator method

		public override IEnumerator GetEnumerator() {
			// Each call returns a new enumerator given the document and this datum.
			return new AdkTextAttributeDatumEnumerator(this.m_document, this);
		}

		// disconnect method

		public virtual void disconnect() {
			// Suppressing finalization stops the finalizer, the only caller of Dispose(false)
			// shown here. ReleaseNative is then not reached through the garbage collector for this
			// object.
			System.GC.SuppressFinalize(this);
		}

		// Dispose method

		~AdkTextAttributeDatum() {
			// The finalizer passes false, which is the case in which Dispose calls ReleaseNative.
			this.Dispose(false);
		}

		/// <summary>
		/// On .NET Framework this attribute lets handlers inside this method catch corrupted-state
		/// exceptions raised during the native release.
		/// </summary>
		[HandleProcessCorruptedStateExceptions()]

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) {
			// Only the finalizer path, with disposing false, releases native state; a call with
			// true does nothing here.
			if (!disposing)
				ReleaseNative();
		}

		// fields

		internal AdkDocument m_document;
		internal IAttributed m_parent;
		internal ulong m_rec;

		// close of scope

	}

	// class AdkTextAttributeDatumFree

	internal partial class AdkTextAttributeDatumFree : TextAttributeDatum {

		// constructor

		internal unsafe AdkTextAttributeDatumFree(AdkDocument document, IAttributed parent, KRAttribute* attp) {
			// The pointer is stored, not copied, so every later read goes back to the same native
			// attribute.
			this.m_attp = attp;
			this.m_parent = parent;
			this.m_document = document;
			// Registers with the garbage collector the native size that Module1.cdo reports for
			// the attribute, so collections are scheduled with that memory counted.
			GC.AddMemoryPressure((long)Module1.cdo(this.m_attp));
		}

		// IsDeleted property

		public override bool IsDeleted {
			[return: MarshalAs(UnmanagedType.U1)]
			get {
				return false;
			}
		}

		// Count property

		public override unsafe int Count {
			get {
				// Count, the indexer, Contains, CopyTo, IndexOf and Text all delegate straight to
				// Module1 on m_attp. Unlike the enumeration and integer wrappers, this class takes
				// no DocInterlock.
				return Module1.bps(this.m_attp);
			}
		}

		// IsSynchronized property

		public override bool IsSynchronized {
			[return: MarshalAs(UnmanagedType.U1)]
			get {
				// Reports true and uses the wrapper itself as SyncRoot, unlike the record-id
				// classes, which report false and use the document.
				return true;
			}
		}

		// Item indexer

		public override unsafe String this[int index] {
			get {
				// No bounds check happens here; out-of-range handling is whatever Module1.bpt
				// does.
				return Module1.bpt(this.m_attp, index);
			}
			set {
				// Every mutating member of this class throws NotSupportedException, so the wrapper
				// can be read but never edited.
				throw new NotSupportedException("Attribute is read-only");
			}
		}

		// SyncRoot property

		public override object SyncRoot {
			get {
				return this;
			}
		}

		// Attributed property

		public override IAttributed Attributed {
			get {
				return this.m_parent;
			}
		}

		// Add method

		public override int Add(string value) {
			throw new NotSupportedException("Attribute is read-only");
		}

		// Clear method

		public override void Clear() {
			throw new NotSupportedException("Attribute is read-only");
		}

		// Contains method

		[return: MarshalAs(UnmanagedType.U1)]
		public override unsafe bool Contains(string value) {
			// The membership test and IndexOf both go through Module1 on the same pointer, as bpv
			// and bpx.
			return Module1.bpv(this.m_attp, value);
		}

		// CopyTo method

		public override unsafe void CopyTo(Array array, int index) {
			// The target array and offset are passed unchanged to Module1.bpw.
			Module1.bpw(this.m_attp, array, index);
		}

		// Document property

		public override Document Document {
			get {
				return this.m_document.Document;
			}
		}

		// Delete method

		public override void Delete() {
			throw new NotSupportedException("Attribute is read-only");
		}

		// IndexOf method

		public override unsafe int IndexOf(string value) {
			return Module1.bpx(this.m_attp, value);
		}

		// Insert method

		public override void Insert(int index, string value) {
			throw new NotSupportedException("Attribute is read-only");
		}

		// Remove method

		public override void Remove(string value) {
			throw new NotSupportedException("Attribute is read-only");
		}

		// RemoveAt method

		public override void RemoveAt(int index) {
			throw new NotSupportedException("Attribute is read-only");
		}

		// Text property

		public override unsafe String Text {
			get {
				// The whole text is read through Module1.bpu, separately from the indexed values.
				return Module1.bpu(this.m_attp);
			}
			set {
				throw new NotSupportedException("Attribute is read-only");
			}
		}

		// GetEnumerator method

		public override IEnumerator GetEnumerator() {
			return new AdkTextAttributeDatumFreeEnumerator(this.m_document, this);
		}

		// Dispose method

		~AdkTextAttributeDatumFree() {
			// Reaches Dispose(false) and so ReleaseNative when the collector finalizes the
			// wrapper.
			this.Dispose(false);
		}

		[HandleProcessCorruptedStateExceptions()]

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) {
			if (!disposing)
				ReleaseNative();
		}

		// fields

		internal unsafe KRAttribute* m_attp;
		internal IAttributed m_parent;
		internal AdkDocument m_document;

		// close of scope

	}

	// class AdkEnumerationAttributeDatum

	internal partial class AdkEnumerationAttributeDatum : EnumerationAttributeDatum, IAttributeDatumImp {

		// constructor

		internal AdkEnumerationAttributeDatum(AdkDocument document, IAttributed parent, ulong rec) {
			// Holds the same document, parent and record identity as the text record wrapper.
			this.m_document = document;
			this.m_parent = parent;
			this.m_rec = rec;
		}

		// Rec property

		[Browsable(false)]

		public virtual ulong Rec {
			get {
				return this.m_rec;
			}
			set {
				// Setting Rec also changes the hash below.
				this.m_rec = value;
			}
		}

		// AdkDocument property

		[Browsable(false)]

		public virtual AdkDocument AdkDocument {
			get {
				return this.m_document;
			}
		}

		// GetHashCode method

		public override int GetHashCode() {
			// Hash is document XOR record, matching the other record-id wrappers.
			return this.m_document.GetHashCode()
				^ this.m_rec.GetHashCode();
		}

		// IsSynchronized property

		public override bool IsSynchronized {
			[return: MarshalAs(UnmanagedType.U1)]
			get {
				return false;
			}
		}

		// SyncRoot property

		public override object SyncRoot {
			get {
				return this.m_document;
			}
		}

		// Attributed property

		public override IAttributed Attributed {
			get {
				return this.m_parent;
			}
		}

		// GetEnumerator method

		public override IEnumerator GetEnumerator() {
			return new AdkEnumerationAttributeDatumEnumerator(this.m_document, this);
		}

		// disconnect method

		public virtual void disconnect() {
			// After this call the finalizer no longer runs, so ReleaseNative is skipped for this
			// wrapper.
			System.GC.SuppressFinalize(this);
		}

		// Dispose method

		~AdkEnumerationAttributeDatum() {
			this.Dispose(false);
		}

		[HandleProcessCorruptedStateExceptions()]

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) {
			// Releases native state only when called from the finalizer.
			if (!disposing)
				ReleaseNative();
		}

		// fields

		internal AdkDocument m_document;
		internal IAttributed m_parent;
		internal ulong m_rec;

		// close of scope

	}

	// class AdkEnumerationAttributeDatumFree

	internal partial class AdkEnumerationAttributeDatumFree : EnumerationAttributeDatum {

		// constructor

		internal unsafe AdkEnumerationAttributeDatumFree(AdkDocument document, IAttributed parent, KRAttribute* attp) {
			this.m_attp = attp;
			this.m_parent = parent;
			this.m_document = document;
			// Counts the native size from Module1.cdo toward garbage-collection pressure for as
			// long as the wrapper lives.
			GC.AddMemoryPressure((long)Module1.cdo(this.m_attp));
		}

		// IsDeleted property

		public override bool IsDeleted {
			[return: MarshalAs(UnmanagedType.U1)]
			get {
				return false;
			}
		}

		// Count property

		public override unsafe int Count {
			get {
				// The raw count from Module1.cdm is converted through Module1.bwn, the same
				// conversion IndexOf applies to a found position.
				return Module1.bwn(Module1.cdm(this.m_attp));
			}
		}

		// IsSynchronized property

		public override bool IsSynchronized {
			[return: MarshalAs(UnmanagedType.U1)]
			get {
				return true;
			}
		}

		// Item indexer

		public override unsafe int this[int index] {
			get {
				// The DocInterlock is disposed at the end of the using block, so it covers both
				// the bounds test and the read.
				using (DocInterlock lock_ = new DocInterlock(this.m_document, true, false)) {
					// The negative test runs first, so the cast to ulong only sees non-negative
					// indexes. With three values, index 3 or -1 throws
					// ArgumentOutOfRangeException, while 0 to 2 are read through Module1.duj.
					if (index < 0 || (ulong)index >= Module1.cdm(this.m_attp))
						throw new ArgumentOutOfRangeException();
					return Module1.duj(this.m_attp, (ulong)index);
				}
			}
			set {
				throw new NotSupportedException("Attribute is read-only");
			}
		}

		// SyncRoot property

		public override object SyncRoot {
			get {
				return this;
			}
		}

		// Attributed property

		public override IAttributed Attributed {
			get {
				return this.m_parent;
			}
		}

		// Add method

		public override int Add(int value) {
			throw new NotSupportedException("Attribute is read-only");
		}

		// Clear method

		public override void Clear() {
			throw new NotSupportedException("Attribute is read-only");
		}

		// Contains method

		[return: MarshalAs(UnmanagedType.U1)]
		public override unsafe bool Contains(int value) {
			using (DocInterlock lock_ = new DocInterlock(this.m_document, true, false)) {
				// Scans linearly from 0 up to the current Module1.cdm count and stops at the first
				// equal value. An attribute with no values returns false at once.
				for (ulong ndex = 0; ndex < Module1.cdm(this.m_attp); ++ndex) {
					if (Module1.duj(this.m_attp, ndex) == value)
						return true;
				}
				return false;
			}
		}

		// CopyTo method

		public override unsafe void CopyTo(Array array, int index) {
			using (DocInterlock lock_ = new DocInterlock(this.m_document, true, false)) {
				// Value ndex lands in array slot index + ndex. With index 2 and three values,
				// slots 2, 3 and 4 are written. Array.SetValue throws if the array is too short or
				// its element type cannot hold the value.
				for (ulong ndex = 0; ndex < Module1.cdm(this.m_attp); ++ndex)
					array.SetValue(Module1.duj(this.m_attp, ndex), (int)((ulong)index + ndex));
			}
		}

		// Document property

		public override Document Document {
			get {
				return this.m_document.Document;
			}
		}

		// Delete method

		public override void Delete() {
			throw new NotSupportedException("Attribute is read-only");
		}

		// IndexOf method

		public override unsafe int IndexOf(int value) {
			using (DocInterlock lock_ = new DocInterlock(this.m_document, true, false)) {
				// The first match wins, so with duplicate values the lowest position is returned;
				// no match gives -1.
				for (ulong ndex = 0; ndex < Module1.cdm(this.m_attp); ++ndex) {
					if (Module1.duj(this.m_attp, ndex) == value)
						return Module1.bwn(ndex);
				}
				return -1;
			}
		}

		// Insert method

		public override void Insert(int index, int value) {
			throw new NotSupportedException("Attribute is read-only");
		}

		// Remove method

		public override void Remove(int value) {
			throw new NotSupportedException("Attribute is read-only");
		}

		// RemoveAt method

		public override void RemoveAt(int index) {
			throw new NotSupportedException("Attribute is read-only");
		}

		// GetEnumerator method

		public override IEnumerator GetEnumerator() {
			return new AdkEnumerationAttributeDatumFreeEnumerator(this.m_document, this);
		}

		// Dispose method

		~AdkEnumerationAttributeDatumFree() {
			// Finalizer path: calls Dispose(false), which releases native state.
			this.Dispose(false);
		}

		[HandleProcessCorruptedStateExceptions()]

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) {
			if (!disposing)
				ReleaseNative();
		}

		// fields

		internal unsafe KRAttribute* m_attp;
		internal IAttributed m_parent;
		internal AdkDocument m_document;

		// close of scope

	}

	// class AdkIntegerAttributeDatum

	internal partial class AdkIntegerAttributeDatum : IntegerAttributeDatum, IAttributeDatumImp {

		// constructor

		internal AdkIntegerAttributeDatum(AdkDocument document, IAttributed parent, ulong rec) {
			// Same identity fields as the other record-id wrappers: document, parent object and
			// record number.
			this.m_document = document;
			this.m_parent = parent;
			this.m_rec = rec;
		}

		// Rec property

		[Browsable(false)]

		public virtual ulong Rec {
			get {
				return this.m_rec;
			}
			set {
				this.m_rec = value;
			}
		}

		// AdkDocument property

		[Browsable(false)]

		public virtual AdkDocument AdkDocument {
			get {
				return this.m_document;
			}
		}

		// GetHashCode method

		public override int GetHashCode() {
			// Equal document and record give an equal hash.
			return this.m_document.GetHashCode()
				^ this.m_rec.GetHashCode();
		}

		// IsSynchronized property

		public override bool IsSynchronized {
			[return: MarshalAs(UnmanagedType.U1)]
			get {
				return false;
			}
		}

		// SyncRoot property

		public override object SyncRoot {
			get {
				return this.m_document;
			}
		}

		// Attributed property

		public override IAttributed Attributed {
			get {
				return this.m_parent;
			}
		}

		// GetEnumerator method

		public override IEnumerator GetEnumerator() {
			return new AdkIntegerAttributeDatumEnumerator(this.m_document, this);
		}

		// disconnect method

		public virtual void disconnect() {
			// Stops the finalizer, so Dispose(false) and ReleaseNative do not run for this
			// instance.
			System.GC.SuppressFinalize(this);
		}

		// Dispose method

		~AdkIntegerAttributeDatum() {
			this.Dispose(false);
		}

		[HandleProcessCorruptedStateExceptions()]

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) {
			if (!disposing)
				ReleaseNative();
		}

		// fields

		internal AdkDocument m_document;
		internal IAttributed m_parent;
		internal ulong m_rec;

		// close of scope

	}

	// class AdkIntegerAttributeDatumFree

	internal partial class AdkIntegerAttributeDatumFree : IntegerAttributeDatum {

		// constructor

		internal unsafe AdkIntegerAttributeDatumFree(AdkDocument document, IAttributed parent, KRAttribute* attp) {
			this.m_attp = attp;
			this.m_parent = parent;
			this.m_document = document;
			// Adds the native size reported by Module1.cdo to the collector's memory pressure.
			GC.AddMemoryPressure((long)Module1.cdo(this.m_attp));
		}

		// IsDeleted property

		public override bool IsDeleted {
			[return: MarshalAs(UnmanagedType.U1)]
			get {
				return false;
			}
		}

		// Count property

		public override unsafe int Count {
			get {
				// The count is converted through Module1.bwn, as in the enumeration wrapper.
				return Module1.bwn(Module1.cdm(this.m_attp));
			}
		}

		// IsSynchronized property

		public override bool IsSynchronized {
			[return: MarshalAs(UnmanagedType.U1)]
			get {
				return true;
			}
		}

		// Item indexer

		public override unsafe int this[int index] {
			get {
				using (DocInterlock lock_ = new DocInterlock(this.m_document, true, false)) {
					// The bounds test matches the enumeration indexer. A negative index or one at
					// or above the Module1.cdm count throws before Module1.cqy is called.
					if (index < 0 || (ulong)index >= Module1.cdm(this.m_attp))
						throw new ArgumentOutOfRangeException();
					return Module1.cqy(this.m_attp, (ulong)index);
				}
			}
			set {
				throw new NotSupportedException("Attribute is read-only");
			}
		}

		// SyncRoot property

		public override object SyncRoot {
			get {
				return this;
			}
		}

		// Attributed property

		public override IAttributed Attributed {
			get {
				return this.m_parent;
			}
		}

		// Add method

		public override int Add(int value) {
			throw new NotSupportedException("Attribute is read-only");
		}

		// Clear method

		public override void Clear() {
			throw new NotSupportedException("Attribute is read-only");
		}

		// Contains method

		[return: MarshalAs(UnmanagedType.U1)]
		public override unsafe bool Contains(int value) {
			using (DocInterlock lock_ = new DocInterlock(this.m_document, true, false)) {
				// Linear search under the document lock, returning true on the first value equal
				// to the argument.
				for (ulong ndex = 0; ndex < Module1.cdm(this.m_attp); ++ndex) {
					if (Module1.cqy(this.m_attp, ndex) == value)
						return true;
				}
				return false;
			}
		}

		// CopyTo method

		public override unsafe void CopyTo(Array array, int index) {
			using (DocInterlock lock_ = new DocInterlock(this.m_document, true, false)) {
				// Writes each value through Array.SetValue at position index + ndex, stopping when
				// ndex reaches the Module1.cdm count.
				for (ulong ndex = 0; ndex < Module1.cdm(this.m_attp); ++ndex)
					array.SetValue(Module1.cqy(this.m_attp, ndex), (int)((ulong)index + ndex));
			}
		}

		// Document property

		public override Document Document {
			get {
				return this.m_document.Document;
			}
		}

		// Delete method

		public override void Delete() {
			throw new NotSupportedException("Attribute is read-only");
		}

		// IndexOf method

		public override unsafe int IndexOf(int value) {
			using (DocInterlock lock_ = new DocInterlock(this.m_document, true, false)) {
				for (ulong ndex = 0; ndex < Module1.cdm(this.m_attp); ++ndex) {
					// Returns the first matching position, converted with Module1.bwn, or -1 when
					// nothing matches.
					if (Module1.cqy(this.m_attp, ndex) == value)
						return Module1.bwn(ndex);
				}
				return -1;
			}
		}

		// Insert method

		public override void Insert(int index, int value) {
			throw new NotSupportedException("Attribute is read-only");
		}

		// Remove method

		public override void Remove(int value) {
			throw new NotSupportedException("Attribute is read-only");
		}

		// RemoveAt method

		public override void RemoveAt(int index) {
			throw new NotSupportedException("Attribute is read-only");
		}

		// GetEnumerator method

		public override IEnumerator GetEnumerator() {
			return new AdkIntegerAttributeDatumFreeEnumerator(this.m_document, this);
		}

		// Dispose method

		~AdkIntegerAttributeDatumFree() {
			this.Dispose(false);
		}

		[HandleProcessCorruptedStateExceptions()]

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) {
			// Native state is released here only on the finalizer path.
			if (!disposing)
				ReleaseNative();
		}

		// fields

		internal unsafe KRAttribute* m_attp;
		internal IAttributed m_parent;
		internal AdkDocument m_document;

		// close of scope

	}
}
