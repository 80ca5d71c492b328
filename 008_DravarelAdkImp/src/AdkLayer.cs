/*
 * Wraps one layer record of a document as a managed Layer, with the document itself as parent.
 * Besides attribute work, it routes object creation by the runtime type of the object to copy. It
 * also hands out an OcdEnumerator bound to this layer. Construction hands the wrapper to the
 * document's Keep, and the finalizer calls release via Dispose(false) unless disconnect has
 * suppressed it.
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
	internal partial class AdkLayer : Layer, ILayerLikeHelper, ILayerHelper, IDocObject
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
		internal AdkDocument m_parent;
		internal ulong m_rec;
		[Browsable(false)]
		public virtual AdkDocument AdkDocument {
			get { return m_document; }
		}
		/// <summary>
		/// Depends on m_rec, so setting Rec changes the hash of a wrapper already stored in a
		/// hashed collection.
		/// </summary>
		override public int GetHashCode() { return m_document.GetHashCode() ^ m_rec.GetHashCode(); }
			
		public virtual void disconnect()
		{
			GC.SuppressFinalize(this);
		}

		internal AdkLayer(AdkDocument document, AdkDocument parent, ulong rec) 
        {
	        m_document = document;
	        m_parent = parent;
	        m_rec = rec;
	        document.Keep(rec, this);
        }

//===========================================================================
// ILayerHelper
//===========================================================================

		AttributeDatumCollection m_attributeData;

		public override AttributeDatumCollection AttributeData
		{
			get
			{
				if (m_attributeData == null)
				{
					m_attributeData = new AdkAttributeDatumCollection(this, this, true);
				}
				return m_attributeData;
			}
		}

		public virtual AttributeDatum CreateAttributeDatum(AttributeDatum existing)
		{
			// existing must implement IAttributeDatumImp or the cast throws.
			return ((IAttributeDatumImp)existing).createHelper(m_document, this, m_rec);
		}

		public virtual void Adopt(AttributeDatum existing)
		{
			((IAttributeDatumImp)existing).adoptHelper(m_document, this, m_rec);
		}

		public virtual Obj CreateObj(Obj placeBefore, Obj existing)
		{
			// Tries PlainObj first, then Instance, and sends anything else to the Assembly
			// overload. A null existing misses both as-checks and reaches that overload as a null
			// Assembly. Any other Obj type throws InvalidCastException.
			PlainObj plainObj = existing as PlainObj;

			if (null != plainObj)
				return CreateObj(placeBefore, plainObj);

			Dravarel.Adk.Instance instance = existing as Dravarel.Adk.Instance;

			if (null != instance)
				return CreateObj(placeBefore, instance);

			return CreateObj(placeBefore, (Dravarel.Adk.Assembly)existing);
		}

		public override void PasteFrom(Stream stream, string basePathOrUri)
		{
			throw new NotImplementedException();
		}

		public virtual Dravarel.Adk.Internal.OcdEnumerator OcdEnumerator()
		{
			// Each call returns a new enumerator bound to this layer wrapper.
			return new AdkImp.OcdEnumerator(this);
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// Only finalization reaches release here.
			if (!disposing)
			{
				release();
			}
		}

		~AdkLayer()
		{
			Dispose(false);
		}
	}
}
