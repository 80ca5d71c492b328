/*
 * Wraps a DmsHandle pointer as a Checkpoint, and equality and hashing both come from that pointer
 * alone. Dispose() takes the managed path: it clears the weak document reference, releases the
 * native handle, then suppresses finalization. Dispose(false) releases only the handle.
 */
using System;
using System.Runtime.InteropServices;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
	/// <summary>
	/// Summary description for AdkCheckpoint.
	/// </summary>
	internal unsafe partial class AdkCheckpoint : Dravarel.Adk.Checkpoint, IDisposable
	{
		private WeakReference document;

		private unsafe DmsHandle* m_pDms;

		private uint m_undoJournalStamp;

		[return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U1)]
		public override bool Equals(Checkpoint value)
		{
			if (value == null)
			{
				return false;
			}
			System.Type obj = value.GetType();
			System.Type type = GetType();
			// Runtime types must match exactly, so a derived instance never equals this one even
			// when both hold the same handle.
			if (type != obj)
			{
				return false;
			}
			return ((AdkCheckpoint)value).m_pDms == m_pDms ? true : false;
		}

		public override int GetHashCode()
		{
			return new IntPtr(m_pDms).GetHashCode();
		}

		private unsafe void DisposeInner()
		{
			document = null;
			DisposeNative();
		}

		private unsafe void DisposeNative()
		{
			var dm = this.m_pDms;
			if (dm != null)
			{
				AdkNative.ReleaseHandle((VELVOVO.IHandlable*)dm);
			}
			// Clearing the pointer means a second release finds null and skips ReleaseHandle.
			m_pDms = null;
		}

		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				DisposeInner();
			}
			else
			{
				DisposeNative();
			}
		}

		public sealed override void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
