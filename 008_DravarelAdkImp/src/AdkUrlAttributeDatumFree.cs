/*
 * Presents a native KRAttribute block as a read-only collection of strings whose Count is fixed at
 * one. The indexer passes the attribute pointer and index to Module1.bpt. Every mutator throws
 * NotSupportedException, the wrapper is its own SyncRoot, and construction reports hdr.alloc bytes
 * as GC memory pressure.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// Summary description for AdkURLAttributeDatumFree.
	/// </summary>
	internal unsafe partial class AdkUrlAttributeDatumFree : UrlAttributeDatum
	{
		internal KRAttribute* m_attp;

		internal IAttributed m_parent;

		internal AdkDocument m_document;

		/// <summary>
		/// Fixed at 1; unlike the date and volume variants, the header's numVal is not consulted.
		/// </summary>
		public override int Count => 1;

		public override bool IsSynchronized
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get
			{
				return true;
			}
		}

		public override unsafe string this[int index]
		{
			get
			{
				// The index is passed to bpt as given, outside any DocInterlock scope.
				return Module1.bpt(m_attp, index);
			}
			set
			{
				throw new NotSupportedException("Attribute is read-only");
			}
		}

		public override object SyncRoot => this;

		public override IAttributed Attributed => m_parent;

		public override int Add(string value)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void Clear()
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void Delete()
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void Insert(int index, string value)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void Remove(string value)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void RemoveAt(int index)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override IEnumerator GetEnumerator()
		{
			// Enumeration uses AdkUrlAttributeDatumFreeEnumerator over this wrapper and its
			// document.
			return new AdkUrlAttributeDatumFreeEnumerator(m_document, this);
		}

		internal AdkUrlAttributeDatumFree(AdkDocument document, IAttributed parent, KRAttribute* attp)
		{
			m_attp = attp;
			m_parent = parent;
			m_document = document;
			// The pressure reported matches the header's allocated size.
			GC.AddMemoryPressure((long)m_attp->hdr.alloc);
		}

		public override bool IsDeleted
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get
			{
				return false;
			}
		}

		public override Document Document => m_document.Document;

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (!disposing)
			{
				Cleanup();
			}
		}
	}
}
