/*
 * Wraps one text primitive record owned by a plain object as a managed TextPrimitive. Layer and
 * Obj come from the owning AdkPlainObj, and construction hands the wrapper to the document's Keep.
 * Attribute calls forward the document, this wrapper and its record to the datum's own helpers.
 */
using System;
using System.ComponentModel;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	internal partial class AdkTextPrimitive : TextPrimitive, IPrimitiveImp
	{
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
		/// Equal document and record give equal hashes across separate wrapper instances.
		/// </summary>
		override public int GetHashCode() { return m_document.GetHashCode() ^ m_rec.GetHashCode(); }
			
		public virtual void disconnect()
		{
			GC.SuppressFinalize(this);
		}

		internal AdkTextPrimitive(AdkDocument document, AdkPlainObj parent, ulong rec) 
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
				if (m_attributeData == null)
				{
					// Created lazily once per wrapper and reused afterwards.
					m_attributeData = new AdkAttributeDatumCollection(this, this, true);
				}
				return m_attributeData;
			}
		}

		public virtual AttributeDatum CreateAttributeDatum(AttributeDatum existing)
		{
			// A null existing throws NullReferenceException; another datum implementation throws
			// InvalidCastException.
			return ((IAttributeDatumImp)existing).createHelper(m_document, this, m_rec);
		}

		public virtual void Adopt(AttributeDatum existing)
		{
			((IAttributeDatumImp)existing).adoptHelper(m_document, this, m_rec);
		}

		public override Layer Layer { get { return m_parent.Layer; } }

		public override PlainObj Obj { get { return m_parent; } }

		public override void InverseTransform(Transformation transform)
		{
			// Passes transform.Inverse to Transform rather than computing an inverse here.
			Transform(transform.Inverse);
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// release runs only when Dispose is called from the finalizer.
			if (!disposing)
			{
				release();
			}
		}

		~AdkTextPrimitive()
		{
			Dispose(false);
		}
	}
}
