/*
 * Enumerates objects through a native OVPEnum pointer plus a second SetEditRange filter, exposing
 * the current object as Obj. release destroys and frees both native structures. Dispose(true) also
 * clears the current object, while the finalizer frees only the native side.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using Dravarel.Adk;
using Dravarel.Adk.Internal;

namespace Dravarel.AdkImp
{
	internal sealed unsafe partial class OVEnumerator : Dravarel.Adk.Internal.OVEnumerator, IDisposable
	{
		AdkDocument m_document;
		RequiredAccessibility m_accessibility;
		ObjInstanceMode m_instanceMode;
		Obj m_obj;												// the current object
		SetEditRange* m_filter2;									// the second filter
		OVPEnum* m_ovpEnum;										// primitive rec enumerator
		public override Obj Obj {get {return m_obj;}}
		void release()
		{
			// The field is set to null before the structure is destroyed, so a repeated release
			// finds null and frees nothing twice.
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
			m_obj = null;
			release();
		}
		[return: MarshalAs(UnmanagedType.U1)]
		bool skipProxy(EquationLayout* rec)
		{
            // True only for a proxy record, and only when all-virtual mode or edit access is
            // requested. For example, any other mode with read access returns false for every
            // record.
            return (m_instanceMode == ObjInstanceMode.ObjInstanceMode_AllVirtual
				|| m_accessibility == RequiredAccessibility.AllowEditAccess)
				&& MGD.isObjProxy(rec);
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
			Dispose(true);
			// Stops the finalizer from running release a second time.
			GC.SuppressFinalize(this);
		}
		~OVEnumerator()
		{
			Dispose(false);
		}
	}
}
