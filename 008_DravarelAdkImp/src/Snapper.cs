/*
 * Disposal for a snapper that holds a native hover-snap thread pointer and a handler on the
 * application's HoverSnap event. The disposing path frees the native part when present,
 * unsubscribes onHoverSnap and clears the application, document and handler references; the
 * finalizer path only frees the native part.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;

namespace Dravarel.AdkImp
{
    public partial class Snapper : IDisposable
    {
        public delegate void HitsHandler(HitWithFeedback[] hits, Dravarel.Adk.Vector feedbackPlaneNormal);

        private unsafe void releaseUnmanaged()
        {
            // The null test guards DisposeUnmanaged, so a snapper without a native hover thread
            // skips it.
            if (this.m_hover != null)
            {
                this.DisposeUnmanaged();
            }
        }

        private unsafe void destroy()
        {
            if (this.m_hover != null)
            {
                this.DisposeUnmanaged();
            }
            AdkApplication snapsApplication = this.m_application;
            if (snapsApplication != null)
            {
                // A new delegate over the same method unsubscribes the earlier one, because
                // delegate equality compares target and method.
                snapsApplication.HoverSnap -= new AdkApplication.HoverSnapHandler(this.onHoverSnap);
            }
            // Cleared after unsubscribing, so the snapper no longer keeps the application,
            // document or handler reachable.
            this.m_application = null;
            this.m_snapDocument = null;
            this.m_snapHandler = null;
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.destroy();
            }
            else
            {
                // Only the native part is touched here, since other managed objects may already be
                // finalized.
                if (this.m_hover != null)
                {
                    this.DisposeUnmanaged();
                }
            }
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }


        private unsafe HoverSnapThread* m_hover;
        private AdkApplication m_application;
        private int m_lastHoverSnapper;
        private AdkDocument m_snapDocument;
        private HitsHandler m_snapHandler;
    }
}
