/*
 * Presentation that holds a native phase-handler pointer and a viewer window handle. Both dispose
 * paths call releasePhase, so native cleanup is the same whether the object is disposed or
 * finalized, and fastDrawDisplay hands out the stored phase pointer itself for drawing code.
 */
using System;
using System.Drawing.Imaging;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Lifetime;
using System.Security.Permissions;
using System.Security;

namespace Dravarel.AdkImp
{
    public partial class ViewerPresentation : Dravarel.Adk.Presentation, System.IDisposable
    {
        /// <summary>
        /// Disposing and finalizer paths both end in releasePhase, so the native cleanup is the same
        /// either way.
        /// </summary>
        private unsafe void destroy()
        {
            this.releasePhase();
        }

        /// <summary>
        /// Returns the stored pointer unchecked, so it is only as valid as the phase it points to.
        /// </summary>
        internal unsafe KRPhaseHandlable* fastDrawDisplay()
        {
            return this.m_phPhase;
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.destroy();
            }
            else
            {
                // The finalizer path skips destroy and calls releasePhase directly.
                this.releasePhase();
            }
        }
        public void Dispose()
        {
            this.Dispose(true);
            // Suppressing finalization after the disposing call keeps releasePhase from being
            // reached a second time through Dispose(false).
            GC.SuppressFinalize(this);
        }

        private unsafe KRPhaseHandlable* m_phPhase;
        private unsafe void* m_hWndViewer;
    }
}
