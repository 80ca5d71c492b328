using System;
using AdkKernel;

namespace Dravarel.AdkImp
{
    /// <summary>The kernel tells the overlay, through its adaptor, when its contents are lost.</summary>
    public abstract partial class OverlayImp : IOverlayInvalidated
    {
        /// <summary>
        /// The kernel remade the overlay's surface: the Graphics over the old one goes, the
        /// subscribers draw again and the result is shown.
        /// </summary>
        void IOverlayInvalidated.RaiseInvalidated()
        {
            this.Render();
            this.RaiseInvalidated();
            this.Render();
        }

        /// <summary>Frees the invalidation adaptor; the kernel stopped calling it when its overlay went.</summary>
        private unsafe void releaseInvalidatedSubscription()
        {
            InvalidatedOverlayAdaptor* adaptor = this.invalidatedSubscription;
            this.invalidatedSubscription = null;
            if (adaptor != null)
                Module1.delete(adaptor, 40ul);
        }
    }
}
