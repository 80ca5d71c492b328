/*
 * Represents a URL attribute identified by a ulong record value (m_rec), together with its owning
 * AdkDocument and its attributed parent. The document and record together give the hash. The
 * document serves as SyncRoot, and enumeration is handed to AdkUrlAttributeDatumEnumerator.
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
	/// Summary description for AdkURLAttributeDatum.
	/// </summary>
	internal partial class AdkUrlAttributeDatum : UrlAttributeDatum, IAttributeDatumImp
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
			// Two datums on the same document and record hash alike, whatever their parent.
			return m_document.GetHashCode() ^ m_rec.GetHashCode();
		}

		public virtual void disconnect()
		{
			GC.SuppressFinalize(this);
		}

		internal AdkUrlAttributeDatum(AdkDocument document, IAttributed parent, ulong rec)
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
			return new AdkUrlAttributeDatumEnumerator(m_document, this);
		}

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// Cleanup is reached only when disposing is false; a call with true does nothing here.
			if (!disposing)
			{
				Cleanup();
			}
		}
	}
}
