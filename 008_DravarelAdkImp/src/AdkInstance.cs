/*
 * Wraps one instance record of a document as a managed Instance whose parent is any layer-like
 * container. OcdName is read through ObjParts from the document and record, and assigning it
 * throws InstanceModificationException. Attribute calls pass the document, this wrapper and the
 * record to the datum's own helpers. The finalizer calls release through Dispose(false) unless
 * disconnect has suppressed it.
 */
using System;
using System.ComponentModel;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	internal partial class AdkInstance : Dravarel.Adk.Instance, IAttributedHelper, IDocObject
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
		internal ILayerLike m_parent;
		internal ulong m_rec;
		[Browsable(false)]
		public virtual AdkDocument AdkDocument {
			get { return m_document; }
		}
		/// <summary>
		/// Two wrappers with the same document and record produce the same hash.
		/// </summary>
		override public int GetHashCode() { return m_document.GetHashCode() ^ m_rec.GetHashCode(); }
			
		public virtual void disconnect()
		{
			GC.SuppressFinalize(this);
		}

		internal AdkInstance(AdkDocument document, ILayerLike parent, ulong rec)
		{
			m_document = document;
			m_parent = parent;
			m_rec = rec;
			// Handing the wrapper to the document's Keep is the last step, after all three fields
			// are set.
			document.Keep(rec, this);
		}
	
//===========================================================================
// IInstanceHelper
//===========================================================================

		public override string OcdName { get { return ObjParts.OcdName(m_document, m_rec); } set { throw new InstanceModificationException(); } }

		/// <summary>
		/// Always false here, and Progenitor below always returns null.
		/// </summary>
		public override bool IsVirtual { [return: MarshalAs(UnmanagedType.U1)] get { return false; } }

		public override Dravarel.Adk.Instance Progenitor { get { return null; } }

		public override Layer Layer { get { return LayerLike.Layer; } }

//===========================================================================
// IAttributedHelper
//===========================================================================

		AttributeDatumCollection m_attributeData;

		public override AttributeDatumCollection AttributeData
		{
			get
			{
				if (m_attributeData == null)
				{
					// Passes false as the third argument where the other wrappers in these files
					// pass true.
					m_attributeData = new AdkAttributeDatumCollection(this, this, false);
				}
				return m_attributeData;
			}
		}

		public virtual AttributeDatum CreateAttributeDatum(AttributeDatum existing)
		{
			// A null existing throws NullReferenceException; a datum of another implementation
			// throws InvalidCastException.
			return ((IAttributeDatumImp)existing).createHelper(m_document, this, m_rec);
		}

		public virtual void Adopt(AttributeDatum existing)
		{
			((IAttributeDatumImp)existing).adoptHelper(m_document, this, m_rec);
		}

		public override Obj LibraryObj()
		{
			throw new NotImplementedException();
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// Dispose(true) does nothing here; release runs only from the finalizer.
			if (!disposing)
			{
				release();
			}
		}

		~AdkInstance()
		{
			Dispose(false);
		}
	}
}
