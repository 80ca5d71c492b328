/*
 * Three wrappers, for photo, raster and OLE primitives, follow one pattern. Each holds a document,
 * its parent AdkPlainObj and a ulong record, registers itself with the document through Keep when
 * constructed, and forwards Layer to the parent. Attribute data comes from a lazily built
 * AdkAttributeDatumCollection that uses the primitive as both owner and record object, with
 * proxies included. CreateAttributeDatum hands the primitive's document, itself and its record to
 * the existing datum's createHelper. The finalizer calls Dispose(false), which calls release,
 * unless disconnect has suppressed finalization.
 */
using System;
using System.ComponentModel;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using Dravarel.Adk;

namespace Dravarel.AdkImp {

	// class AdkPhotoPrimitive

	internal partial class AdkPhotoPrimitive : PhotoPrimitive, IPrimitiveImp {

		// constructor

		internal AdkPhotoPrimitive(AdkDocument document, AdkPlainObj parent, ulong rec) {
			this.m_document = document;
			this.m_parent = parent;
			this.m_rec = rec;
			// Keep runs after the fields are set, so the document receives a fully initialised
			// wrapper together with its record number.
			document.Keep(rec, this);
		}

		// Rec property

		[Browsable(false)]

		public virtual ulong Rec {
			get {
				return this.m_rec;
			}
			set {
				// Changing Rec does not repeat the Keep call made in the constructor, and it
				// changes GetHashCode.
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
			// Uses the same document-XOR-record hash as the attribute datum wrappers.
			return this.m_document.GetHashCode()
				^ this.m_rec.GetHashCode();
		}

		// disconnect method

		public virtual void disconnect() {
			// Suppresses finalization, so release is not reached through the finalizer for this
			// primitive.
			System.GC.SuppressFinalize(this);
		}

		// AttributeData property

		private AttributeDatumCollection m_attributeData;

		public override AttributeDatumCollection AttributeData {
			get {
				// The collection is built on the first read and cached, so later reads return the
				// same instance.
				if (this.m_attributeData == null)
					this.m_attributeData = new AdkAttributeDatumCollection(this, this, true);
				return this.m_attributeData;
			}
		}

		// CreateAttributeDatum method

		public virtual AttributeDatum CreateAttributeDatum(AttributeDatum existing) {
			// existing must implement IAttributeDatumImp or the cast throws InvalidCastException.
			// The helper receives this primitive's document, the primitive itself and its record.
			return ((IAttributeDatumImp)existing).createHelper(this.m_document, this, this.m_rec);
		}

		// Adopt method

		public virtual void Adopt(AttributeDatum existing) {
			((IAttributeDatumImp)existing).adoptHelper(this.m_document, this, this.m_rec);
		}

		// Layer property

		public override Layer Layer {
			get {
				// The primitive stores no layer of its own; the parent object supplies it.
				return this.m_parent.Layer;
			}
		}

		// Obj property

		public override PlainObj Obj {
			get {
				return this.m_parent;
			}
		}

		// InverseTransform method

		public override void InverseTransform(Dravarel.Adk.Transformation transform) {
			// The inverse is applied by passing the transformation's Inverse to Transform.
			this.Transform(transform.Inverse);
		}

		// Dispose method

		~AdkPhotoPrimitive() {
			this.Dispose(false);
		}

		[HandleProcessCorruptedStateExceptions()]

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) {
			// release runs only when Dispose is reached from the finalizer.
			if (!disposing)
				release();
		}

		// fields

		internal AdkDocument m_document;
		internal AdkPlainObj m_parent;
		internal ulong m_rec;

		// close of scope

	}

	// class AdkRasterPrimitive

	internal partial class AdkRasterPrimitive : RasterPrimitive, IPrimitiveImp {

		// constructor

		internal AdkRasterPrimitive(AdkDocument document, AdkPlainObj parent, ulong rec) {
			this.m_document = document;
			this.m_parent = parent;
			this.m_rec = rec;
			// Registers this raster wrapper with the document under its record number once all
			// fields are set.
			document.Keep(rec, this);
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
			return this.m_document.GetHashCode()
				^ this.m_rec.GetHashCode();
		}

		// disconnect method

		public virtual void disconnect() {
			System.GC.SuppressFinalize(this);
		}

		// AttributeData property

		private AttributeDatumCollection m_attributeData;

		public override AttributeDatumCollection AttributeData {
			get {
				// The attribute collection is built once and reused, with this primitive as both
				// owner and record object.
				if (this.m_attributeData == null)
					this.m_attributeData = new AdkAttributeDatumCollection(this, this, true);
				return this.m_attributeData;
			}
		}

		// CreateAttributeDatum method

		public virtual AttributeDatum CreateAttributeDatum(AttributeDatum existing) {
			// Throws InvalidCastException unless existing implements IAttributeDatumImp.
			return ((IAttributeDatumImp)existing).createHelper(this.m_document, this, this.m_rec);
		}

		// Adopt method

		public virtual void Adopt(AttributeDatum existing) {
			((IAttributeDatumImp)existing).adoptHelper(this.m_document, this, this.m_rec);
		}

		// Layer property

		public override Layer Layer {
			get {
				return this.m_parent.Layer;
			}
		}

		// Obj property

		public override PlainObj Obj {
			get {
				return this.m_parent;
			}
		}

		// InverseTransform method

		public override void InverseTransform(Dravarel.Adk.Transformation transform) {
			// Applies Transform with the transformation's Inverse.
			this.Transform(transform.Inverse);
		}

		// Dispose method

		~AdkRasterPrimitive() {
			this.Dispose(false);
		}

		[HandleProcessCorruptedStateExceptions()]

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) {
			// Only the finalizer path calls release.
			if (!disposing)
				release();
		}

		// fields

		internal AdkDocument m_document;
		internal AdkPlainObj m_parent;
		internal ulong m_rec;

		// close of scope

	}

	// class AdkOlePrimitive

	internal partial class AdkOlePrimitive : OlePrimitive, IPrimitiveImp {

		// constructor

		internal AdkOlePrimitive(AdkDocument document, AdkPlainObj parent, ulong rec) {
			this.m_document = document;
			this.m_parent = parent;
			this.m_rec = rec;
			// Registers this OLE wrapper with the document under its record number once all fields
			// are set.
			document.Keep(rec, this);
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
			return this.m_document.GetHashCode()
				^ this.m_rec.GetHashCode();
		}

		// disconnect method

		public virtual void disconnect() {
			System.GC.SuppressFinalize(this);
		}

		// AttributeData property

		private AttributeDatumCollection m_attributeData;

		public override AttributeDatumCollection AttributeData {
			get {
				// Built lazily on the first read and reused after that.
				if (this.m_attributeData == null)
					this.m_attributeData = new AdkAttributeDatumCollection(this, this, true);
				return this.m_attributeData;
			}
		}

		// CreateAttributeDatum method

		public virtual AttributeDatum CreateAttributeDatum(AttributeDatum existing) {
			// The cast to IAttributeDatumImp fails for data that does not implement it; otherwise
			// the helper gets this primitive's document and record.
			return ((IAttributeDatumImp)existing).createHelper(this.m_document, this, this.m_rec);
		}

		// Adopt method

		public virtual void Adopt(AttributeDatum existing) {
			((IAttributeDatumImp)existing).adoptHelper(this.m_document, this, this.m_rec);
		}

		// Layer property

		public override Layer Layer {
			get {
				return this.m_parent.Layer;
			}
		}

		// Obj property

		public override PlainObj Obj {
			get {
				return this.m_parent;
			}
		}

		// InverseTransform method

		public override void InverseTransform(Dravarel.Adk.Transformation transform) {
			this.Transform(transform.Inverse);
		}

		// Dispose method

		~AdkOlePrimitive() {
			this.Dispose(false);
		}

		[HandleProcessCorruptedStateExceptions()]

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing) {
			// release is reached only from the finalizer, through Dispose(false).
			if (!disposing)
				release();
		}

		// fields

		internal AdkDocument m_document;
		internal AdkPlainObj m_parent;
		internal ulong m_rec;

		// close of scope

	}
}
