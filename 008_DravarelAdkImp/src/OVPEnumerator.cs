/*
 * Enumerates primitives through a native OVPEnum pointer plus a second SetEditRange filter,
 * exposing the current primitive as Primitive. The native structures are destroyed and freed in
 * release, which both Dispose(true) and the finalizer reach. Only Dispose(true) also clears the
 * current primitive.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	internal sealed unsafe partial class OVPEnumerator : Dravarel.Adk.Internal.OVPEnumerator, IDisposable
	{
		AdkDocument m_document;
		RequiredAccessibility m_accessibility;
		Primitive m_prim;										// the current object
		SetEditRange* m_filter2;									// the second filter
		OVPEnum* m_ovpEnum;										// primitive rec enumerator
		public override Primitive Primitive {get {return m_prim;}}
		void release()
		{
			// Each pointer is cleared before it is destroyed, so a second release does nothing.
			if (m_ovpEnum != null)
			{
				OVPEnum* tmpenum = m_ovpEnum;
				m_ovpEnum = null;
				MGD.destroyOVPEnum(tmpenum);
				MGD.delete(tmpenum, 352);
			}
			if (m_filter2 != null)
			{
				SetEditRange* tmpfilter = m_filter2;
				m_filter2 = null;
				MGD.destroySetEditRange(tmpfilter);
				MGD.delete(tmpfilter, 64);
			}
		}
		void release2()
		{
			m_prim = null;
			release();
		}
		[return: MarshalAs(UnmanagedType.U1)]
		bool skipProxy(AreaLayout* rec)
		{
			// Instance mode plays no part here: only edit access together with a proxy record
			// gives true.
			return m_accessibility == RequiredAccessibility.AllowEditAccess && MGD.isPrimitiveProxy(rec);
		}
		[HandleProcessCorruptedStateExceptions]
		protected void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				release2();
			}
			else
			{
				release();
			}
		}
		public sealed override void Dispose()
		{
			// Suppressing finalization after release avoids a second native free.
			Dispose(true);
			GC.SuppressFinalize(this);
		}
		~OVPEnumerator()
		{
			Dispose(false);
		}
	}
}
