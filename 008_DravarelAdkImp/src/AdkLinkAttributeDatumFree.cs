/*
 * Presents a native KRAttribute block as a read-only list of Hit values tied to a document and a
 * parent. Count reads the header's numVal, and element reads delegate to get. Every mutator,
 * including the indexer's setter, throws NotSupportedException. The wrapper is its own SyncRoot,
 * and construction reports hdr.alloc bytes as GC memory pressure.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Dravarel.Adk.UI;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// Summary description for AdkLinkAttributeDatumFree.
	/// </summary>
	internal unsafe partial class AdkLinkAttributeDatumFree : Dravarel.Adk.LinkAttributeDatum
	{
		internal KRAttribute* m_attp;

		internal Dravarel.Adk.IAttributed m_parent;

		internal AdkDocument m_document;

		public override int Count
		{
			get
			{
				return (int)(m_attp->hdr.numVal);
			}
		}

		public override bool IsSynchronized
		{
			[return: MarshalAs(UnmanagedType.U1)]
			get
			{
				// Reported as synchronized, with this wrapper as SyncRoot rather than the
				// document, unlike the record-based link datum.
				return true;
			}
		}

		public override Hit this[int index]
		{
			get
			{
				// The index is passed unchanged to get, which produces the Hit.
				return get(index);
			}
			set
			{
				// Writing through the indexer throws, like every other mutator.
				throw new NotSupportedException("Attribute is read-only");
			}
		}

		public override object SyncRoot => this;

		public override Dravarel.Adk.IAttributed Attributed => m_parent;

		public override int Add(Hit value)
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

		public override void Insert(int index, Hit value)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void Remove(Hit value)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void RemoveAt(int index)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override IEnumerator GetEnumerator()
		{
			return new AdkLinkAttributeDatumFreeEnumerator(m_document, this);
		}

		internal AdkLinkAttributeDatumFree(AdkDocument document, Dravarel.Adk.IAttributed parent, KRAttribute* attp)
		{
			m_attp = attp;
			m_parent = parent;
			m_document = document;
			// The header's allocated size, cast to long, is the amount the GC is told about.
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

		public override Dravarel.Adk.Document Document => m_document.Document;

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (!disposing)
			{
				Cleanup();
			}
		}
	}
}
