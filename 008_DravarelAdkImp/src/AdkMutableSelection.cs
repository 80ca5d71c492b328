/*
 * Releases a native selection when disposed or finalized, and clears it on request while also
 * notifying a held window handle if there is one. Both release paths run the same steps, and the
 * base class disposal runs after them in every case.
 */
using System;
using System.Runtime.InteropServices;
using Dravarel.Adk;

namespace Dravarel.AdkImp
{
	internal partial class AdkMutableSelection : AdkConstSelectionWrapper
	{
		protected unsafe override void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				try
				{
					this.ReleaseSelectionDisposing();
					// The return happens inside try, so the finally block still runs base disposal
					// once and the finalizer-path release is skipped.
					return;
				}
				finally
				{
					base.Dispose(disposing);
				}
			}
			try
			{
				this.ReleaseSelectionFinalizing();
			}
			finally
			{
				base.Dispose(disposing);
			}
		}

		private unsafe void ReleaseSelectionDisposing()
		{
			VELVOVO.ic* ptr = this.nativeSelection;
			if (ptr != null)
			{
				Module1.cjt(ptr);
				Module1.delete(ptr);
				// Runs only when a native selection existed, reporting 116 bytes of unmanaged
				// memory as released to the garbage collector.
				GC.RemoveMemoryPressure(116L);
			}
		}

		private unsafe void ReleaseSelectionFinalizing()
		{
			VELVOVO.ic* ptr = this.nativeSelection;
			if (ptr != null)
			{
				Module1.cjt(ptr);
				Module1.delete(ptr);
				GC.RemoveMemoryPressure(116L);
			}
		}

		public unsafe override void Clear()
		{
			Module1.ckl(Module1.cjv(this.nativeSelection));
			HWND__* ptr = this.nativeViewer;
			if (ptr != null)
			{
				// This call is skipped when no window handle is held, so clearing still works
				// without a viewer.
				Module1.ckg(ptr, 0u, 0);
			}
		}

		private unsafe VELVOVO.ic* nativeSelection;

		private unsafe HWND__* nativeViewer;
	}
}
