/*
 * Presents a native KRAttribute block as a read-only list of DateTime values, where each number in
 * parm.u.pn is a day count added to an epoch date built in the code. Count and element reads come
 * straight from the block's header and value array. Indexed reads, Contains, IndexOf and CopyTo
 * each run inside a DocInterlock on the document, and every mutator throws NotSupportedException.
 * The constructor reports hdr.alloc bytes as GC memory pressure.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// Summary description for AdkDateAttributeDatumFree.
	/// </summary>
	internal unsafe partial class AdkDateAttributeDatumFree : DateAttributeDatum
	{
		internal KRAttribute* m_attp;

		internal IAttributed m_parent;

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
				return true;
			}
		}

		public override DateTime this[int index]
		{
			get
			{
				using (new DocInterlock(m_document, true, false))
				{
					// Negative indexes and indexes at or past numVal throw; with numVal 3, only 0
					// to 2 pass. The using block still disposes the interlock when this throws.
					if (index < 0 || (ulong)index >= m_attp->hdr.numVal)
					{
						throw new ArgumentOutOfRangeException();
					}
					// A stored value of 10 yields the epoch date plus ten days.
					return new DateTime(1858, 11, 17).AddDays(m_attp->parm.u.pn[(ulong)index]);
				}
			}
			set
			{
				throw new NotSupportedException("Attribute is read-only");
			}
		}

		public override object SyncRoot
		{
			get
			{
				return this;
			}
		}

		public override IAttributed Attributed => m_parent;

		public override int Add(DateTime value)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void Clear()
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		[return: MarshalAs(UnmanagedType.U1)]
		public override bool Contains(DateTime value)
		{
			using (new DocInterlock(m_document, true, false))
			{
				for (ulong num = 0uL; num < m_attp->hdr.numVal; num++)
				{
					// Matching is exact DateTime equality after the same conversion the indexer
					// uses, and the first hit ends the scan.
					if (new DateTime(1858, 11, 17).AddDays(m_attp->parm.u.pn[num]) == value)
					{
						return true;
					}
				}
			}
			return false;
		}

		public override void CopyTo(Array array, int index)
		{
			using (new DocInterlock(m_document, true, false))
			{
				// Element num goes to array position index + num; with index 2 and three values,
				// slots 2, 3 and 4 are filled.
				for (ulong num = 0uL; num < m_attp->hdr.numVal; num++)
				{
					DateTime value = new DateTime(1858, 11, 17).AddDays(m_attp->parm.u.pn[num]);
					array.SetValue(value, index + (int)num);
				}
			}
		}

		public override void Delete()
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override int IndexOf(DateTime value)
		{
			using (new DocInterlock(m_document, true, false))
			{
				for (ulong num = 0uL; num < m_attp->hdr.numVal; num++)
				{
					if (new DateTime(1858, 11, 17).AddDays(m_attp->parm.u.pn[num]) == value)
					{
						return (int)num;
					}
				}
			}
			// -1 means no stored value converts to an equal DateTime.
			return -1;
		}

		public override void Insert(int index, DateTime value)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void Remove(DateTime value)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void RemoveAt(int index)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override IEnumerator GetEnumerator()
		{
			return new AdkDateAttributeDatumFreeEnumerator(m_document, this);
		}

		internal AdkDateAttributeDatumFree(AdkDocument document, IAttributed parent, KRAttribute* attp)
		{
			m_attp = attp;
			m_parent = parent;
			m_document = document;
			// The pressure reported is the block's allocated size, not the number of values.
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
