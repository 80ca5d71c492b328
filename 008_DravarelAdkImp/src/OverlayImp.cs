/*
 * Managed overlay over a native overlay that subclasses supply through getNativeOverlay; opacity,
 * erase and render calls all go through that pointer. A Graphics is built lazily from the native
 * device context and cached until Render or teardown disposes it, so drawing between two renders
 * shares one Graphics. The first Invalidated subscription allocates a native adaptor bound to this
 * overlay, and releaseInvalidatedSubscription frees native state on both dispose paths. Members
 * marked Synchronized lock on the instance, so Graphics creation, Render and opacity changes do
 * not interleave across threads.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;

namespace Dravarel.AdkImp
{
    public abstract partial class OverlayImp : Dravarel.Adk.UI.Overlay, IDisposable
    {
        /// <summary>
        /// Called again for every native operation here; the returned pointer is never stored in
        /// this class.
        /// </summary>
        protected abstract unsafe NativeOverlay* getNativeOverlay();

        /// <summary>
        /// Teardown order: handlers hear Disposed first, while the cached Graphics still exists,
        /// then the Graphics is released, and only then is native cleanup run through
        /// releaseInvalidatedSubscription.
        /// </summary>
        private void destroy()
        {
            // Copied to a local so the null test and the call use the same delegate; it is cleared
            // after the call so a second teardown does not notify again.
            EventHandler handler = this.disposed;
            if (handler != null)
            {
                handler(this, EventArgs.Empty);
                this.disposed = null;
            }
            Graphics graphics_ = this.graphics;
            if (graphics_ != null)
            {
                graphics_.Dispose();
                this.graphics = null;
            }
            if (null != this.invalidated)
            {
                this.invalidated = null;
            }

            // Runs last, after handlers and the Graphics are gone, so no managed code still refers
            // to the native adaptor when it is released.
            releaseInvalidatedSubscription();
        }

        /// <summary>
        /// Delegate.Combine and Remove accept null, so the first add and the last remove need no
        /// special case.
        /// </summary>
        public override event EventHandler Disposed { add { this.disposed = (EventHandler)Delegate.Combine(this.disposed, value); } remove { this.disposed = (EventHandler)Delegate.Remove(this.disposed, value); } }
        public override unsafe Graphics Graphics
        {
            [MethodImpl(MethodImplOptions.Synchronized)]
            get
            {
                // Synchronized, so two threads cannot each create a Graphics and lose one; after
                // Render disposes it the next read builds a fresh one, and the text hint is set
                // again at that point.
                if (null == this.graphics)
                {
                    Graphics created = global::System.Drawing.Graphics.FromHdc((IntPtr)this.getNativeOverlay()->doGetHdc());
                    this.graphics = created;
                    created.TextRenderingHint = TextRenderingHint.AntiAliasGridFit;
                }
                return this.graphics;
            }
        }
        public override unsafe double Opacity
        {
            get
            {
                return this.getNativeOverlay()->doGetOpacity();
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                NativeOverlay* native = this.getNativeOverlay();
                // Values are clamped to 0..1 before use: 1.5 becomes 1 and -0.2 becomes 0.
                if (value < 0)
                {
                    value = 0;
                }
                else if (value > 1)
                {
                    value = 1;
                }
                // The native setter runs only when the clamped value differs from the current
                // native opacity.
                if (value != native->doGetOpacity())
                {
                    native->doSetOpacity(value);
                }
            }
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        public override unsafe void Render()
        {
            // The cached Graphics is disposed before the native render, so the next Graphics read
            // builds a new one from the device context.
            Graphics cached = this.graphics;
            if (null != cached)
            {
                cached.Dispose();
                this.graphics = null;
            }
            this.getNativeOverlay()->doRender();
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        public override void Draw(Dravarel.Adk.Obj obj, Dravarel.Adk.UI.DrawMode drawMode, Dravarel.Adk.Transformation transform)
        {
            // Forwards with a null layer; the cast selects the overload that takes an ILayerLike.
            Draw(obj, drawMode, (Dravarel.Adk.ILayerLike)null, transform);
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        public override void Draw(Dravarel.Adk.Obj obj, Dravarel.Adk.UI.DrawMode drawMode)
        {
            Draw(obj, drawMode, (Dravarel.Adk.ILayerLike)null, (Dravarel.Adk.Transformation)null);
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        public override void Draw(Dravarel.Adk.Primitive primitive, Dravarel.Adk.UI.DrawMode drawMode, Dravarel.Adk.Transformation transform)
        {
            // Forwards with a null Obj; the cast selects the overload that takes an Obj.
            Draw(primitive, drawMode, (Dravarel.Adk.Obj)null, transform);
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        public override void Draw(Dravarel.Adk.Primitive primitive, Dravarel.Adk.UI.DrawMode drawMode)
        {
            Draw(primitive, drawMode, (Dravarel.Adk.Obj)null, (Dravarel.Adk.Transformation)null);
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        public override void Draw(Dravarel.Adk.Polyline polyline, Pen pen, Dravarel.Adk.Transformation transform)
        {
            // The polyline is transformed first, and the two-argument overload draws the result
            // with the pen.
            Draw(polyline.Transform(transform), pen);
        }
        [MethodImpl(MethodImplOptions.Synchronized)]
        public override unsafe void Erase()
        {
            this.getNativeOverlay()->doErase();
        }
        public override void Invalidate()
        {
            // Order matters: Erase clears the overlay, Invalidated handlers then draw onto it, and
            // Render shows their drawing and drops the cached Graphics.
            this.Erase();
            this.RaiseInvalidated();
            this.Render();
        }
        public override unsafe event Dravarel.Adk.UI.InvalidOverlaysEventHandler Invalidated
        {
            add
            {
                this.invalidated = (Dravarel.Adk.UI.InvalidOverlaysEventHandler)Delegate.Combine(this.invalidated, value);
                // Every add combines the handler, but the native adaptor is made only on the first
                // add while invalidatedSubscription is null; remove never frees it, so it lives
                // until dispose.
                if (null == this.invalidatedSubscription)
                {
                    NativeOverlay* native = this.getNativeOverlay();
                    // Allocates a 40-byte block; if Construct throws, the finally frees the block
                    // with the same size and the exception propagates, leaving
                    // invalidatedSubscription null so a later add tries again.
                    InvalidatedOverlayAdaptor* adaptor = (InvalidatedOverlayAdaptor*)Module1.@new(40ul);
                    bool constructed = false;
                    try
                    {
                        if (adaptor != null)
                        {
                            adaptor = adaptor->Construct(this, native);
                        }
                        constructed = true;
                    }
                    finally
                    {
                        if (!constructed)
                        {
                            Module1.delete(adaptor, 40ul);
                        }
                    }
                    this.invalidatedSubscription = adaptor;
                }
            }
            remove
            {
                this.invalidated = (Dravarel.Adk.UI.InvalidOverlaysEventHandler)Delegate.Remove(this.invalidated, value);
            }
        }
        public override Dravarel.Adk.UI.DisplaySettings Settings
        {
            get
            {
                // Created on first read; since the setter rejects null, the getter never returns
                // null.
                if (null == this.settings)
                {
                    this.settings = new Dravarel.Adk.UI.DisplaySettings();
                }
                return this.settings;
            }
            set
            {
                if (value == null)
                {
                    throw new System.ArgumentNullException();
                }
                this.settings = value;
            }
        }
        public void RaiseInvalidated()
        {
            if (null != this.invalidated)
            {
                // The event arguments carry a one-element array holding this overlay.
                this.invalidated.Invoke(this, new Dravarel.Adk.UI.InvalidOverlaysEventArgs(new Dravarel.Adk.UI.Overlay[] { this }));
            }
        }

        /// <summary>
        /// Only a disposing call runs the full managed teardown; a finalizer call runs native
        /// cleanup through releaseInvalidatedSubscription alone, because other managed objects
        /// may already be finalized.
        /// </summary>
        [HandleProcessCorruptedStateExceptions]
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                this.destroy();
            }
            else
            {
                this.releaseInvalidatedSubscription();
            }
        }
        public sealed override void Dispose()
        {
            this.Dispose(true);
            // Native state is already released by the disposing call, so finalization is no longer
            // needed.
            GC.SuppressFinalize(this);
        }

        private Graphics graphics;
        private Dravarel.Adk.UI.InvalidOverlaysEventHandler invalidated;
        private EventHandler disposed;
        private Dravarel.Adk.UI.DisplaySettings settings;
        private unsafe InvalidatedOverlayAdaptor* invalidatedSubscription;
    }
}
