/*
 * Wraps one window record of a document as a managed Window, with the document as parent. It hands
 * out enumerators over the window's phases and saved views, each bound to this wrapper. Attribute
 * creation and adoption go through the datum's helpers. Adopting saved views or phases and
 * creating phases all throw NotImplementedException. The constructor does not hand the wrapper to
 * the document's Keep.
 */
using System;
using System.ComponentModel;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	internal unsafe partial class AdkWindow : Window, IWindowHelper, IAttributedHelper, IDocObject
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
		/// XOR of the document and record hashes; changing Rec changes it.
		/// </summary>
		override public int GetHashCode() { return m_document.GetHashCode() ^ m_rec.GetHashCode(); }
			
		public virtual void disconnect()
		{
			GC.SuppressFinalize(this);
		}

		internal AdkWindow(AdkDocument document, AdkDocument parent, ulong rec) 
        {
	        m_document = document;
	        m_parent = parent;
	        m_rec = rec;
        }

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
					// Created on first read and cached.
					m_attributeData = new AdkAttributeDatumCollection(this, this, true);
				}
				return m_attributeData;
			}
		}

//===========================================================================
// IWindowHelper
//===========================================================================

		public virtual AttributeDatum CreateAttributeDatum(AttributeDatum existing)
		{
			// existing must implement IAttributeDatumImp; otherwise the cast throws, and a null
			// existing throws NullReferenceException.
			return ((IAttributeDatumImp)existing).createHelper(m_document, this, m_rec);
		}

		public virtual void Adopt(SavedView existing)
		{
			throw new NotImplementedException();
		}

		public virtual void Adopt(Phase existing, Phase placeBefore)
		{
			throw new NotImplementedException();
		}

		public virtual void Adopt(AttributeDatum existing)
		{
			((IAttributeDatumImp)existing).adoptHelper(m_document, this, m_rec);
		}

		[NonSerialized]
		PhaseCollection m_phases;

		public virtual Phase CreatePhase(Phase existing, Phase placeBefore)
		{
			throw new NotImplementedException();
		}

		public virtual Dravarel.Adk.Internal.PhaseEnumerator PhaseEnumerator()
		{
			// Each call returns a new enumerator over this window.
			return new AdkImp.PhaseEnumerator(this);
		}

		public virtual Dravarel.Adk.Internal.SavedViewEnumerator SavedViewEnumerator()
		{
			// Like PhaseEnumerator above, each call builds a fresh enumerator bound to this
			// window.
			return new AdkImp.SavedViewEnumerator(this);
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// Only the finalizer path reaches release.
			if (!disposing)
			{
				release();
			}
		}

		~AdkWindow()
		{
			Dispose(false);
		}
	}
}
