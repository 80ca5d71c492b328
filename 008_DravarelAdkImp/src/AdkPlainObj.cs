/*
 * Wraps one plain object record under a layer-like parent as a managed PlainObj that owns
 * primitives. Primitive copies and adoptions are handed to the primitive's own IPrimitiveImp
 * helper. That helper receives this object's document, the wrapper itself, its record and the
 * primitive to insert before. Attribute work follows the same pattern, and PrimitiveEnumHelper
 * enumerates primitives bound to this object.
 */
using System;
using System.ComponentModel;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using System.IO;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	internal partial class AdkPlainObj : PlainObj, IPlainObjHelper, IDocObject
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
		/// Wrappers with the same document and record hash alike; setting Rec changes the value.
		/// </summary>
		override public int GetHashCode() { return m_document.GetHashCode() ^ m_rec.GetHashCode(); }
			
		public virtual void disconnect()
		{
			GC.SuppressFinalize(this);
		}

		internal AdkPlainObj(AdkDocument document, ILayerLike parent, ulong rec) 
        {
	        m_document = document;
	        m_parent = parent;
	        m_rec = rec;
	        // Hands the wrapper to the document's Keep only after all three fields are set.
	        document.Keep(rec, this);
        }

//===========================================================================
// IPlainObjHelper
//===========================================================================

		public override Layer Layer { get { return LayerLike.Layer; } }

		AttributeDatumCollection m_attributeData;

		public override AttributeDatumCollection AttributeData
		{
			get
			{
				if (m_attributeData == null)
				{
					// Built on first access and cached for the wrapper's lifetime.
					m_attributeData = new AdkAttributeDatumCollection(this, this, true);
				}
				return m_attributeData;
			}
		}

		public virtual AttributeDatum CreateAttributeDatum(AttributeDatum existing)
		{
			return ((IAttributeDatumImp)existing).createHelper(m_document, this, m_rec);
		}

		/// <summary>
		/// toAdopt must implement IPrimitiveImp or the cast throws InvalidCastException;
		/// placeBefore is passed on as given.
		/// </summary>
		public virtual void Adopt(Primitive toAdopt, Primitive placeBefore)
		{
			((IPrimitiveImp)toAdopt).adoptHelper(
				m_document,
				this, 
				m_rec, 
				placeBefore);
		}

		public virtual void Adopt(AttributeDatum existing)
		{
			((IAttributeDatumImp)existing).adoptHelper(m_document, this, m_rec);
		}

		/// <summary>
		/// Returns whatever the copied primitive's createHelper builds under this object; a toCopy
		/// of another implementation throws InvalidCastException.
		/// </summary>
		public virtual Primitive CreatePrimitive(Primitive toCopy, Primitive placeBefore)
		{
			return ((IPrimitiveImp)toCopy).createHelper(
				m_document, 
				this, 
				m_rec, 
				placeBefore);
		}

		public override void PasteFrom(Stream stream, string basePathOrUri)
		{
			throw new NotImplementedException();
		}

		public virtual Dravarel.Adk.Internal.PrimitiveEnumHelper PrimitiveEnumHelper()
		{
			return new AdkImp.PrimitiveEnumHelper(this);
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// Only the finalizer reaches release.
			if (!disposing)
			{
				release();
			}
		}

		~AdkPlainObj()
		{
			Dispose(false);
		}
	}
}
