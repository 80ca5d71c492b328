/*
 * Presents a native KRAttribute block as a read-only list of doubles, where each value in
 * parm.u.pn is multiplied by 1E-12 on every read. Count comes from the header's numVal. Indexed
 * reads, Contains, IndexOf and CopyTo each run inside a DocInterlock on the document, and every
 * mutator throws NotSupportedException. Construction reports hdr.alloc bytes as GC memory
 * pressure.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// Summary description for AdkVolumeAttributeDatumFree.
	/// </summary>
	internal unsafe partial class AdkVolumeAttributeDatumFree : VolumeAttributeDatum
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

		public override double this[int index]
		{
			get
			{
				using (new DocInterlock(m_document, true, false))
				{
					// Negatives are rejected before the ulong cast, which would otherwise turn
					// them into huge values; with numVal 4, only 0 to 3 pass.
					if (index < 0 || (ulong)index >= m_attp->hdr.numVal)
					{
						throw new ArgumentOutOfRangeException();
					}
					// A stored 2500000000000 reads as 2.5.
					return m_attp->parm.u.pn[(ulong)index] * 1E-12;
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

		public override int Add(double value)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void Clear()
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		[return: MarshalAs(UnmanagedType.U1)]
		public override bool Contains(double value)
		{
			using (new DocInterlock(m_document, true, false))
			{
				for (ulong num = 0uL; num < m_attp->hdr.numVal; num++)
				{
					// Equality is exact on the scaled double with no tolerance, so a caller must
					// pass the same product this code computes.
					if (m_attp->parm.u.pn[num] * 1E-12 == value)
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
				for (ulong num = 0uL; num < m_attp->hdr.numVal; num++)
				{
					// Values land at index, index + 1 and so on; with index 5 and numVal 2, slots
					// 5 and 6 are written.
					array.SetValue(m_attp->parm.u.pn[num] * 1E-12, index + (int)num);
				}
			}
		}

		public override void Delete()
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override int IndexOf(double value)
		{
			using (new DocInterlock(m_document, true, false))
			{
				for (ulong num = 0uL; num < m_attp->hdr.numVal; num++)
				{
					if (m_attp->parm.u.pn[num] * 1E-12 == value)
					{
						return (int)num;
					}
				}
			}
			// Returns -1 when no scaled value is exactly equal.
			return -1;
		}

		public override void Insert(int index, double value)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void Remove(double value)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override void RemoveAt(int index)
		{
			throw new NotSupportedException("Attribute is read-only");
		}

		public override IEnumerator GetEnumerator()
		{
			return new AdkVolumeAttributeDatumFreeEnumerator(m_document, this);
		}

		internal AdkVolumeAttributeDatumFree(AdkDocument document, IAttributed parent, KRAttribute* attp)
		{
			m_attp = attp;
			m_parent = parent;
			m_document = document;
			// The pressure reported equals the header's allocated size.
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
