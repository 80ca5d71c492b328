/*
 * Represents a date attribute identified by a ulong record value (m_rec), together with its owning
 * AdkDocument and its attributed parent. The hash combines the document's hash with the record's.
 * The document object serves as SyncRoot, and enumeration is handed to
 * AdkDateAttributeDatumEnumerator.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// Summary description for AdkDateAttributeDatum.
	/// </summary>
	internal partial class AdkDateAttributeDatum : DateAttributeDatum, IAttributeDatumImp
	{
		internal AdkDocument m_document;

		internal IAttributed m_parent;

		internal ulong m_rec;

		[Browsable(false)]
		public virtual ulong Rec
		{
			get
			{
				return m_rec;
			}
			set
			{
				m_rec = value;
			}
		}

		[Browsable(false)]
		public virtual AdkDocument AdkDocument => m_document;

		public override int GetHashCode()
		{
			// XOR of both hashes, so two datums on the same document and record hash alike,
			// whatever their parent.
			return m_document.GetHashCode() ^ m_rec.GetHashCode();
		}

		public virtual void disconnect()
		{
			GC.SuppressFinalize(this);
		}

		internal AdkDateAttributeDatum(AdkDocument document, IAttributed parent, ulong rec)
		{
			m_document = document;
			m_parent = parent;
			m_rec = rec;
		}

		public override bool IsSynchronized
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get
			{
				return false;
			}
		}

		public override object SyncRoot => m_document;

		public override IAttributed Attributed => m_parent;

		public override IEnumerator GetEnumerator()
		{
			return new AdkDateAttributeDatumEnumerator(m_document, this);
		}

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// Cleanup runs only when disposing is false; a call with true does nothing here.
			if (!disposing)
			{
				Cleanup();
			}
		}
	}
}
