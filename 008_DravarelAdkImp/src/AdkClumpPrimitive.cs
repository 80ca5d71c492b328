/*
 * Wraps one clump primitive record of a document, identified by a ulong record number, as a
 * managed ClumpPrimitive owned by a plain object. The constructor hands the wrapper to the
 * document's Keep under its record. The document, this wrapper and the record are then passed to
 * the attribute datum helpers. Layer and Obj come from the owning plain object, and the finalizer
 * calls release through Dispose(false) unless disconnect has suppressed finalization.
 */
using System;
using System.ComponentModel;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	internal unsafe partial class AdkClumpPrimitive : ClumpPrimitive, IPrimitiveImp
	{
		/// <summary>
		/// Setting Rec changes GetHashCode, because the hash mixes m_rec; a wrapper already stored
		/// in a hashed collection should not be given a new record.
		/// </summary>
		[Browsable(false)]
		public virtual ulong Rec {
			get
			{
				return (m_rec);
			}
			set
			{
				m_rec = value;
			}
		}

		internal AdkDocument m_document;
		internal AdkPlainObj m_parent;
		internal ulong m_rec;
		[Browsable(false)]
		public virtual AdkDocument AdkDocument {
			get { return m_document; }
		}
		/// <summary>
		/// XORs the document's hash with the record's; ulong.GetHashCode XORs its high and low
		/// 32-bit halves, so record 0x100000002 contributes 1 ^ 2 = 3 before the document hash is
		/// mixed in.
		/// </summary>
		override public int GetHashCode() { return m_document.GetHashCode() ^ m_rec.GetHashCode(); }
			
		/// <summary>
		/// Once finalization is suppressed, the finalizer's Dispose(false), and with it release, no
		/// longer runs for this wrapper.
		/// </summary>
		public virtual void disconnect()
		{
			GC.SuppressFinalize(this);
		}

		internal AdkClumpPrimitive(AdkDocument document, AdkPlainObj parent, ulong rec) 
        {
	        m_document = document;
	        m_parent = parent;
	        m_rec = rec;
	        document.Keep(rec, this);
        }

//===========================================================================
// IPrimitiveHelper
//===========================================================================

		AttributeDatumCollection m_attributeData;

		public override AttributeDatumCollection AttributeData
		{
			get
			{
				// Built on the first read and cached, so later reads return the same collection.
				if (m_attributeData == null)
				{
					m_attributeData = new AdkAttributeDatumCollection(this, this, true);
				}
				return m_attributeData;
			}
		}

		public virtual AttributeDatum CreateAttributeDatum(AttributeDatum existing)
		{
			// A datum that is not an IAttributeDatumImp throws InvalidCastException, and a null
			// existing throws NullReferenceException on the call.
			return ((IAttributeDatumImp)existing).createHelper(m_document, this, m_rec);
		}

		public virtual void Adopt(AttributeDatum existing)
		{
			((IAttributeDatumImp)existing).adoptHelper(m_document, this, m_rec);
		}

		public override Layer Layer {get { return m_parent.Layer; }}

		public override PlainObj Obj {get { return m_parent; }}

		public override void InverseTransform(Transformation transform)
		{
			Transform(transform.Inverse);
		}

		/// <summary>
		/// Forwards to the three-argument overload with createExtraPrimitives set to true, so the
		/// handler is always given extra primitives to process.
		/// </summary>
		public override void SetPolyface(Polyface pf, ClumpPrimitive.PolyfaceFragmentHandler processIt)
		{
			this.SetPolyface(pf, true, processIt);
		}

		public override void SetPolyface(Polyface pf, [MarshalAs(UnmanagedType.U1)] bool createExtraPrimitives)
		{
			this.SetPolyface(pf, createExtraPrimitives, null);
		}

		/// <summary>
		/// A null parent throws ArgumentNullException; a parent that is not an AdkPlainObj fails
		/// the cast with InvalidCastException.
		/// </summary>
		internal static ClumpPrimitive Create(PlainObj parent, Primitive placeBefore, string matstyle, string linestyle, MGDSClump* sf)
		{
			if (null == parent)
				throw new ArgumentNullException("parent");

			return ((AdkPlainObj)parent).CreateClumpPrimitive(placeBefore, matstyle, linestyle, sf);
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// Only the finalizer path, with disposing false, reaches release; Dispose(true) does
			// nothing here.
			if (!disposing)
			{
				release();
			}
		}

		~AdkClumpPrimitive()
		{
			Dispose(false);
		}
	}
}
