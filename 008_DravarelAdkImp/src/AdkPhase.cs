/*
 * Wraps one phase record of a window as a managed Phase, reporting its owning AdkWindow as Window.
 * It creates object and primitive enumerators bound to this phase. These take the caller's
 * accessibility and name pattern and, for objects, the instance mode. The constructor does not
 * hand the wrapper to the document's Keep.
 */
using System;
using System.ComponentModel;
using System.Runtime.ExceptionServices;
using Dravarel.Adk;
using Dravarel.Adk.Internal;
using System.Runtime.InteropServices;

namespace Dravarel.AdkImp
{
	internal partial class AdkPhase : Phase, IPhaseHelper, IDocObject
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
		internal AdkWindow m_parent;
		internal ulong m_rec;
		[Browsable(false)]
		public virtual AdkDocument AdkDocument {
			get { return m_document; }
		}
		/// <summary>
		/// The hash mixes the document and record, so changing Rec changes it.
		/// </summary>
		override public int GetHashCode() { return m_document.GetHashCode() ^ m_rec.GetHashCode(); }
			
		public virtual void disconnect()
		{
			GC.SuppressFinalize(this);
		}

		internal AdkPhase(AdkDocument document, AdkWindow parent, ulong rec) 
        {
	        m_document = document;
	        m_parent = parent;
	        m_rec = rec;
        }

//===========================================================================
// IPhaseHelper
//===========================================================================

		public override Window Window { get { return m_parent; } }

		public virtual Dravarel.Adk.Internal.OVEnumerator OVEnumerator(RequiredAccessibility accessibility, string wildname, ObjInstanceMode instanceMode)
		{
			// All arguments pass through unchanged to a new enumerator bound to this phase.
			return new AdkImp.OVEnumerator(this, accessibility, wildname, instanceMode);
		}

		public virtual Dravarel.Adk.Internal.OVPEnumerator OVPEnumerator(RequiredAccessibility accessibility, string wildname)
		{
			return new AdkImp.OVPEnumerator(this, accessibility, wildname);
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			// Only the finalizer reaches release here.
			if (!disposing)
			{
				release();
			}
		}

		~AdkPhase()
		{
			Dispose(false);
		}
	}
}
