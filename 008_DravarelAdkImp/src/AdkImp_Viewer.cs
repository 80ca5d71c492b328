/*
 * Wraps a native viewer graphics window for a managed host. ViewerImp holds the display settings,
 * an owned selection and its presentation, and a native graphics pointer; it turns the settings
 * into a packed flag word for the native side and tears its parts down in a fixed order on
 * Dispose. ViewerOverlay builds a 136-byte native overlay on the viewer's graphics child the first
 * time it is needed and frees it on disposal, and overlays can be chained through Prev and Next.
 * Fixed-size opaque structs stand for native blocks that managed code only holds or points to. The
 * ModuleLoading types report load failures, including a second exception raised while handling the
 * first, and run registered cleanup handlers when the domain unloads or the process exits, while
 * the attribute enumerators read values under a document lock.
 */
using System;
using System.Threading;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Security;
using System.Drawing;
using System.Windows;
using System.Drawing.Printing;
using System.Security.Permissions;
using System.Collections;
using Dravarel.Adk;
using Dravarel.Adk.UI;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Runtime.ExceptionServices;

using Dravarel.AdkImp;

namespace Dravarel.AdkImp
{
	[Serializable]
    public partial class ViewerImp : IDisposable
    {
        /// <summary>
        /// The window this viewer shows; Window returns it and destroyViewer sets it to null.
        /// </summary>
        private AdkWindow m_dataSource;
        /// <summary>
        /// Settings whose SettingChanged event is routed to onSettingsChanged; the subscription
        /// moves with every assignment through Settings and is removed on destroy.
        /// </summary>
        private DisplaySettings m_settings;
        /// <summary>
        /// Owned selection; destroyViewer disposes it before the presentation and before the native
        /// resources.
        /// </summary>
        private Dravarel.Adk.Selection m_extraData;
		private ViewerPresentation m_extraDataPresentation;
		/// <summary>
		/// The fields marked NonSerialized are skipped by serialization, so a deserialized viewer
		/// starts with empty rectangles, a null graphics pointer, m_disposed false and the
		/// snap-space flag cleared.
		/// </summary>
		[NonSerialized]
        private Rectangle m_spaceForDrawingWindow;
		[NonSerialized]
        private Rectangle m_spaceForSnaps;
        /// <summary>
        /// Native graphics window; cacheSettings does nothing while this is null, so settings only
        /// reach the native side once it exists.
        /// </summary>
        [NonSerialized]
        unsafe ViewGraphicsWindow* m_graphics;
        [NonSerialized]
        private bool m_disposed;

        /// <summary>
        /// Flag that doMouseLeave checks before it calls the native side, and clears afterwards.
        /// </summary>
        [NonSerialized] bool m_ouseWithinSnapSpace;
		[NonSerialized] uint m_numOverdrawn;

        public Dravarel.Adk.Window Window
        {
            get
            {
                // Each accessor checks m_disposed first, because destroyViewer nulls m_dataSource
                // and m_settings and a later read would otherwise hand back null without any
                // error.
                if (m_disposed)
                {
                    throw new ObjectDisposedException("Dravarel.Adk.Viewer");
                }
                return m_dataSource;
            }
        }

        public Dravarel.Adk.UI.DisplaySettings Settings
        {
            get
            {
                if (m_disposed)
                {
                    throw new ObjectDisposedException("Dravarel.Adk.Viewer");
                }
                return m_settings;
            }
            set
            {
                if (m_disposed)
                {
                    throw new ObjectDisposedException("Dravarel.Adk.Viewer");
                }
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                // A new delegate with the same target and method compares equal to the one added
                // earlier, so this -= removes the existing subscription from the old settings
                // object before the field is replaced.
                EventHandler handler = new EventHandler(onSettingsChanged);
                m_settings.SettingChanged -= handler;
                m_settings = value;
                m_settings.SettingChanged += handler;
                // Calling the handler directly makes the viewer react to the whole new settings
                // object at once, rather than waiting for a later single setting change.
                onSettingsChanged(this, EventArgs.Empty);
            }
        }

        public ViewerImp()
		{
			// Settings are never null while the viewer is live: the setter rejects null and only
			// destroyViewer clears the field.
			m_settings = new DisplaySettings();
			m_settings.SettingChanged += new EventHandler(onSettingsChanged);
		}

        /// <summary>
        /// Releases only native resources; managed fields are left alone because on this path the
        /// objects they refer to may already have been collected.
        /// </summary>
        private void finalizeViewer()
		{
			disposeUnmanaged();
		}

        private void destroyViewer()
        {
            // The m_disposed guard makes teardown run once; a second call finds the flag set and
            // returns without touching anything.
            if (!m_disposed)
            {
                // The flag is set before any teardown step, so the accessors reject calls from
                // this point on even if one of the Dispose calls below throws.
                m_disposed = true;
                ViewerPresentation presentation = null;
                // Order: selection, then presentation, then native resources, then the settings
                // subscription, so the settings object stops holding a reference back to this
                // viewer.
                Dravarel.Adk.Selection selection = m_extraData;
                if (selection != null)
                {
                    ((IDisposable)selection).Dispose();
                }
                m_extraData = null;
				presentation = m_extraDataPresentation;
				if (presentation != null)
				{
					((IDisposable)presentation).Dispose();
				}
				m_extraDataPresentation = null;
				disposeUnmanaged();
                m_dataSource = null;
				if (m_settings != null)
				{
					// Same delegate-equality rule as in the setter: this equal delegate removes
					// the subscription made in the constructor or by the last assignment.
					EventHandler handler = new EventHandler(onSettingsChanged);
                    m_settings.SettingChanged -= handler;
                }
                m_settings = null;
            }
        }

        public unsafe void doMouseLeave(IntPtr hwnd)
        {
            // Does nothing unless the flag is set, so repeated leave notifications cost nothing.
            if (m_ouseWithinSnapSpace)
            {
				// Looks up the graphics child for the given window handle; when none is found the
				// native call is skipped but the flag is still cleared, so a later leave does not
				// repeat the lookup.
				ViewGraphicsWindow* graph = graphicsChild(hwnd);
				if (graph != null)
                {
					Module1.dsj(graph);
				}
				m_ouseWithinSnapSpace = false;
            }
        }

        private unsafe void cacheSettings()
		{

			// Settings are read fresh on each call, and nothing is sent until a native graphics
			// window exists.
			if (m_graphics != null)
            {
				uint flags;
                DisplaySettings disp = m_settings;
                if (disp != null)
                {
					// Each bit is set when its setting is off: 1 parallelogram optimise, 2 stretch
					// optimise, 4 StretchDIBits, 8 GDI+ optimise, 16 text antialiasing. With only
					// RasterStretchOptimise and AntiAliasText off the word is 2 | 16 = 18; with
					// all five off it is 31; with all on it is 0.
					flags = 0u;
					uint parallelogramFlags;
					if (disp.RasterParallelogramOptimise)
					{
						parallelogramFlags = flags;
                    }
					else
					{
						parallelogramFlags = 1u;
					}
					flags = parallelogramFlags;
					if (!m_settings.RasterStretchDIBits)
					{
						flags = flags | 4u;
                    }
					if (!m_settings.RasterStretchOptimise)
					{
						flags = flags | 2u;
                    }
					if (!m_settings.RasterGdiPlusOptimise)
					{
						flags = flags | 8u;
                    }
					if (!m_settings.AntiAliasText)
					{
						flags = flags | 16u;
                    }
					ViewGraphicsWindow* graphics = this.m_graphics;
					bool textAsFormulas = m_settings.TextAsFormulas;
					// Greeking and TextAsFormulas travel as separate arguments next to the flag
					// word; the fourth argument is false on this path.
					Module1.dsh(graphics, m_settings.Greeking, textAsFormulas, false, flags);
				}
			}
		}

		/// <summary>
		/// With disposing true the full teardown in destroyViewer runs; with false only native
		/// resources are released and the managed objects are not touched.
		/// </summary>
		[HandleProcessCorruptedStateExceptions] protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				destroyViewer();
			}
			else
			{
                disposeUnmanaged();
            }
		}

		public void Dispose()
		{
			Dispose(true);
			// Tells the runtime not to finalize this object, since Dispose(true) has already
			// released both managed and native parts.
			System.GC.SuppressFinalize(this);
		}
    }
}


namespace Dravarel.AdkImp
{
	public partial class ViewerOverlay : OverlayImp
	{
		/// <summary>
		/// Native overlay created on first use by getNativeOverlay and owned by this object; it is
		/// freed with the same 136-byte size it was allocated with.
		/// </summary>
		private unsafe NativeOverlay* nativeOverlay;
		/// <summary>
		/// Control whose window handle is used to find the viewer's graphics child.
		/// </summary>
		private Control viewer;
		private ViewerImp viewerImp;
		/// <summary>
		/// Neighbours in a doubly linked overlay chain; each setter stores only its own link, so
		/// whoever changes the chain must update both sides.
		/// </summary>
		private ViewerOverlay m_Prev;
		private ViewerOverlay m_Next;

		protected unsafe override NativeOverlay* getNativeOverlay()
		{
			// Later calls return the cached pointer. If no graphics child is found yet, null is
			// returned and creation is tried again on the next call.
			if (nativeOverlay == null)
			{
                NativeOverlay* nativeOverlay;
                // Reading Control.Handle creates the window handle if the control does not have
                // one yet.
                nint handle = viewer.Handle;
				ViewGraphicsWindow* viewGraphicsWindow = viewerImp.graphicsChild(handle);
				if (viewGraphicsWindow != null)
				{
                    // Memory is allocated first and constructed by a separate call, so the finally
                    // below can free it if construction throws.
                    var memory = (NativeOverlay*)Module1.@new(136uL);
                    bool constructed = false;
                    try
					{
						if (memory != null)
						{
							nativeOverlay = Module1.dsp(memory, (ViewerBase*)viewGraphicsWindow);
							constructed = true;
						} else
						{
							// Allocation gave null: the overlay stays null and there is nothing to
							// free.
							nativeOverlay = null;
							constructed = true;
						}
					}
					finally
					{
						// constructed is false only when dsp threw; the raw memory is then freed
						// with its allocation size, the exception goes on outward and the field
						// keeps its old null value.
						if (!constructed)
						{
							Module1.delete(memory, 136uL);
						}
					}
                    this.nativeOverlay = nativeOverlay;
				}
			}
			return nativeOverlay;
		}

		/// <summary>
		/// The native overlay is not made here; it waits for the first getNativeOverlay call, when
		/// the control's graphics child can be found.
		/// </summary>
		public unsafe ViewerOverlay(Control viewer, ViewerImp graphicsSupport)
		{
			nativeOverlay = null;
			this.viewer = viewer;
			viewerImp = graphicsSupport;
		}

		private void destroyOverlay()
		{
			releaseNativeOverlay();
		}

		private unsafe void releaseNativeOverlay()
		{
			// The native cleanup call comes before freeing the memory, and the field is cleared
			// afterwards so a second release finds null and does nothing.
			NativeOverlay* existing = this.nativeOverlay;
			if (existing != null)
			{
				Module1.dsq(existing);
				Module1.delete(existing, 136uL);
			}
			this.nativeOverlay = null;
		}

        public ViewerOverlay Prev
		{
			get
			{
				return m_Prev;
			}
			set
			{
				m_Prev = value;
			}
		}

        public ViewerOverlay Next
		{
			get
			{
				return m_Next;
			}
			set
			{
				m_Next = value;
			}
		}

        /// <summary>
        /// Both paths release the native overlay, and base.Dispose runs in finally so the base
        /// class is torn down even if the release throws; the paths differ only in the flag passed
        /// to the base.
        /// </summary>
        [HandleProcessCorruptedStateExceptions] protected override void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				try
				{
					destroyOverlay();
				}
				finally
				{
					base.Dispose(true);
				}
			} else
			{
                try
                {
                    releaseNativeOverlay();
                }
                finally
                {
					base.Dispose(false);
				}
			}
		}
    }
}

/// <summary>
/// Opaque fixed-size block: StructLayout Size sets its byte size and the single private field only
/// sets its alignment, so managed code can hold or point to the native data without reading its
/// contents. The blocks that follow use the same pattern with other sizes.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size = 131)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock131
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 28)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock28
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 29)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock29
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 30)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock30
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 31)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock31
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 169)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock169
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 32)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock32
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 33)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock33
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 34)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock34
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 35)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock35
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 36)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock36
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 37)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock37
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 38)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock38
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 39)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock39
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 40)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock40
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 41)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock41
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 42)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock42
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 43)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock43
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 44)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock44
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 45)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock45
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 46)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock46
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 47)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock47
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 48)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock48
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 49)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock49
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 50)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock50
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 53)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock53
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 56)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock56
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 59)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock59
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 61)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock61
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 63)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock63
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 75)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock75
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 79)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock79
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 84)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock84
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 85)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock85
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 89)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock89
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 92)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock92
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 93)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock93
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 94)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock94
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 95)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock95
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 96)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock96
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 101)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock101
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 102)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock102
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 105)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock105
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 106)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock106
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 108)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock108
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 109)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock109
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 112)]
[UnsafeValueType]
[NativeCppClass]
internal struct NativeBlock112
{
	private long m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 113)]
[NativeCppClass]
[UnsafeValueType]
internal struct NativeBlock113
{
	private long m_data;
}
/// <summary>
/// Same pattern with an int field, giving four-byte alignment, and without UnsafeValueType.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size = 28)]
[NativeCppClass]
internal struct NativeIntBlock28A
{
	private int m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 52)]
[NativeCppClass]
internal struct NativeIntBlock52A
{
	private int m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 20)]
[NativeCppClass]
internal struct NativeIntBlock20
{
	private int m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 28)]
[NativeCppClass]
internal struct NativeIntBlock28B
{
	private int m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 36)]
[NativeCppClass]
internal struct NativeIntBlock36
{
	private int m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 44)]
[NativeCppClass]
internal struct NativeIntBlock44
{
	private int m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 52)]
[NativeCppClass]
internal struct NativeIntBlock52B
{
	private int m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 60)]
[NativeCppClass]
internal struct NativeIntBlock60
{
	private int m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 68)]
[NativeCppClass]
internal struct NativeIntBlock68
{
	private int m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 76)]
[NativeCppClass]
internal struct NativeIntBlock76
{
	private int m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 12)]
[NativeCppClass]
internal struct NativeIntBlock12
{
	private int m_data;
}
[StructLayout(LayoutKind.Sequential, Size = 84)]
[NativeCppClass]
internal struct NativeIntBlock84
{
	private int m_data;
}
/// <summary>
/// Same pattern with a double field, giving eight-byte alignment over 56 bytes.
/// </summary>
[StructLayout(LayoutKind.Sequential, Size = 56)]
[UnsafeValueType]
[NativeCppClass]
internal struct AXES
{
	private double m_data;
}


namespace ModuleLoading
{
	[Serializable]
	internal class ModuleLoadException : Exception
	{
        /// <summary>
        /// Message text for a failure that occurs while an earlier load failure is being handled.
        /// </summary>
        public const string Nested = "A nested exception occurred after the primary exception that caused the C++ module to fail to load.\n";

		/// <summary>
		/// Serialization constructor; it only forwards to the base so the base can restore message
		/// and inner exception.
		/// </summary>
		protected ModuleLoadException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
        }

		public ModuleLoadException(string message, Exception innerException)
			: base(message, innerException)
		{
		}

		public ModuleLoadException(string message)
            : base(message)
        {
        }
	}

	[Serializable]
	internal class ModuleLoadExceptionHandlerException : ModuleLoadException
	{
		/// <summary>
		/// Placeholders in order: runtime type, message, primary exception text, nested exception
		/// text.
		/// </summary>
		private const string formatString = "\n{0}: {1}\n--- Start of primary exception ---\n{2}\n--- End of primary exception ---\n\n--- Start of nested exception ---\n{3}\n--- End of nested exception ---\n";
		private Exception m_nestedException;

        protected ModuleLoadExceptionHandlerException(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
		{
			// Reads the key that GetObjectData writes; the two names must stay identical, or
			// deserialization cannot find the value.
			NestedException = (Exception)info.GetValue("NestedException", typeof(Exception));
		}

        /// <summary>
        /// innerException is the primary failure and nestedException is the one raised while
        /// handling it.
        /// </summary>
        public ModuleLoadExceptionHandlerException(string message, Exception innerException, Exception nestedException)
            : base(message, innerException)
        {
            NestedException = nestedException;
		}

		public Exception NestedException
		{
			get
			{
				return m_nestedException;
			}
			set
			{
				m_nestedException = value;
			}
		}

        public override string ToString()
        {
			object[] args;
			string nestedText;
            string innerText;
            // Missing parts become empty strings, so the output keeps all four sections even when
            // an exception is absent.
            if (InnerException != null)
			{
                innerText = InnerException.ToString();
			} else
			{
                innerText = string.Empty;
			}
			if (NestedException != null)
			{
				nestedText = NestedException.ToString();
			} else
			{
				nestedText = string.Empty;
			}
			args = new object[4];
			// GetType gives the runtime type, so subclasses show their own name in the header.
			args[0] = GetType();
			string innerArg;
            string messageArg;
            if (Message != null)
			{
				messageArg = Message;
			} else
			{
				messageArg = string.Empty;
			}
			args[1] = messageArg;
			if (innerText != null)
			{
				innerArg = innerText;
			} else
			{
				innerArg = string.Empty;
			}
			args[2] = innerArg;
			string nestedArg;
			if (nestedText != null)
			{
				nestedArg = nestedText;
			} else
			{
				nestedArg = string.Empty;
			}
			args[3] = nestedArg;
			return string.Format(formatString, args);
        }

        [SecurityCritical]
        public override void GetObjectData(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
		{
			base.GetObjectData(info, context);
			// Stored with declared type Exception so it matches the lookup in the serialization
			// constructor.
			info.AddValue("NestedException", NestedException, typeof(Exception));
		}
    }

	/// <summary>
	/// Stack of cleanup handlers; Stack enumerates from the top, so the most recently added handler
	/// runs first at unload.
	/// </summary>
	internal class ModuleUninitializer : Stack
	{
		/// <summary>
		/// One lock guards both the push in AddHandler and the walk in SingletonDomainUnload.
		/// </summary>
		private static object @lock;
        internal static ModuleUninitializer _ModuleUninitializer;

		[SecuritySafeCritical]
        internal void AddHandler(EventHandler handler)
        {
			bool lockTaken = false;
			// Constrained regions and PrepareDelegate prepare code ahead of time, so the handler
			// and the finally that releases the lock can still run under resource pressure.
			RuntimeHelpers.PrepareConstrainedRegions();
            try
            {
                RuntimeHelpers.PrepareConstrainedRegions();
                // With the ref lockTaken form, the finally knows whether the lock was really
                // taken, so Exit is only called on a lock this thread holds.
                Monitor.Enter(@lock, ref lockTaken);
                RuntimeHelpers.PrepareDelegate(handler);
                Push(handler);
            }
            finally
            {
				if (lockTaken)
				{
					Monitor.Exit(@lock);
				}
			}
		}

        [SecurityCritical]
        static ModuleUninitializer()
        {
            // The lock is created before the singleton, so it exists before any AddHandler call
            // can reach it.
            @lock = new object();
            _ModuleUninitializer = new ModuleUninitializer();
        }

        [SecuritySafeCritical]
        private ModuleUninitializer()
        {
            // One delegate is attached to both DomainUnload and ProcessExit, so registered
            // handlers run on either event.
            EventHandler handler = new EventHandler(SingletonDomainUnload);
			AppDomain.CurrentDomain.DomainUnload += handler;
            AppDomain.CurrentDomain.ProcessExit += handler;
        }

        [SecurityCritical]
        [PrePrepareMethod]
        private void SingletonDomainUnload(object source, EventArgs arguments)
        {
            bool lockTaken = false;
            RuntimeHelpers.PrepareConstrainedRegions();
            try
            {
                RuntimeHelpers.PrepareConstrainedRegions();
                Monitor.Enter(@lock, ref lockTaken);
                // Handlers run while the lock is held, so an AddHandler from another thread waits
                // until the walk ends; if a handler throws, the walk stops and the handlers still
                // below it do not run.
                System.Collections.IEnumerator enumerator = GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        ((EventHandler)enumerator.Current).Invoke(source, arguments);
                    }
                }
                finally
                {
					IDisposable disposable = enumerator as IDisposable;
					if (disposable != null)
					{
						disposable.Dispose();
					}
				}
            }
			finally
            {
                if (lockTaken)
                {
                    Monitor.Exit(@lock);
                }
            }
		}
    }
}


namespace Dravarel.AdkImp
{
	internal sealed partial class AdkVolumeAttributeDatumEnumerator : IEnumerator
	{
		/// <summary>
		/// m_index starts at -1, meaning before the first element, as IEnumerator requires before
		/// the first MoveNext.
		/// </summary>
		private AdkDocument m_document;
		private AdkVolumeAttributeDatum m_datum;
        private int m_index;

        public sealed override string ToString()
        {
            // Appends the document's text to the default type name, giving "TypeName (document
            // text)".
            string documentText = m_document.ToString();
			return string.Format("{0} ({1})", base.ToString(), documentText);
        }

		internal AdkVolumeAttributeDatumEnumerator(AdkDocument document, AdkVolumeAttributeDatum datum)
		{
			m_document = document;
            m_datum = datum;
            m_index = -1;
        }
	}

	internal sealed class AdkVolumeAttributeDatumFreeEnumerator : IEnumerator
	{
		AdkDocument m_document;
        AdkVolumeAttributeDatumFree m_datum;
		int m_index;

        public sealed override string ToString()
        {
			return string.Format("{0}", base.ToString());
        }

		unsafe public object Current
		{
			get
			{
				// The document stays locked for the whole read, and the using block releases it
				// even when the read throws.
				using (DocInterlock docInterlock = new DocInterlock(m_document, true, false))
				{
					try
					{
						// The native value is scaled by 1E-12 and boxed as a double, so a raw
						// 3000000000000 comes back as 3.0.
						return Module1.cdp(m_datum.m_attp, (ulong)m_index) * 1E-12;
					}
					catch (ArgumentOutOfRangeException innerException)
					{
						throw new InvalidOperationException("Attribute enumeration out of range", innerException);
					}
				}
			}
		}

		internal AdkVolumeAttributeDatumFreeEnumerator(AdkDocument document, AdkVolumeAttributeDatumFree datum)
        {
			m_document = document;
            m_datum = datum;
            m_index = -1;
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public bool MoveNext()
        {
			// The index moves by one until it equals count and then stays there. With count 2 the
			// calls return true, true, false, false and leave m_index at 2; with count 0 the first
			// call returns false.
			int count = m_datum.Count;
			int index;
			index = m_index;
            if (index < count)
			{
				m_index = index + 1;
            }
			return m_index < count;
        }

        /// <summary>
        /// Back to before the first element, so the next MoveNext goes to index 0.
        /// </summary>
        public void Reset()
        {
            m_index = -1;
        }
    }

	sealed partial class AdkEnumerationAttributeDatumEnumerator : IEnumerator
	{
		/// <summary>
		/// Same fields and starting position as the volume attribute enumerator.
		/// </summary>
		private AdkDocument m_document;
		private AdkEnumerationAttributeDatum m_datum;
        private int m_index;

        public sealed override string ToString()
        {
			string documentText = m_document.ToString();
			return string.Format("{0} ({1})", base.ToString(), documentText);
        }

        internal AdkEnumerationAttributeDatumEnumerator(AdkDocument document, AdkEnumerationAttributeDatum datum)
        {
            m_document = document;
            m_datum = datum;
            m_index = -1;
        }
    }

	sealed class AdkEnumerationAttributeDatumFreeEnumerator : IEnumerator
	{
		private AdkDocument m_document;
        private AdkEnumerationAttributeDatumFree m_datum;
		private int m_index;

        public sealed override string ToString()
        {
			return string.Format("{0}", base.ToString());
        }

        unsafe public object Current
		{
			get
			{
				using (DocInterlock docInterlock = new DocInterlock(m_document, true, false))
				{
					try
					{
						// Returns the native value as it comes, without the 1E-12 scaling used by
						// the volume enumerator.
						return Module1.duj(m_datum.m_attp, (ulong)m_index);
					}
					catch (ArgumentOutOfRangeException innerException)
					{
						throw new InvalidOperationException("Attribute enumeration out of range", innerException);
					}
				}
			}
		}

		internal AdkEnumerationAttributeDatumFreeEnumerator(AdkDocument document, AdkEnumerationAttributeDatumFree datum)
        {
            m_document = document;
            m_datum = datum;
            m_index = -1;
        }

        [return: MarshalAs(UnmanagedType.U1)]
        public bool MoveNext()
        {
			// Same stepping rule as the volume enumerator's MoveNext: the index stops at count,
			// and MoveNext returns true only while it is below count.
			int count = m_datum.Count;
			int index;
			index = m_index;
            if (index < count)
			{
				m_index = index + 1;
            }
			return m_index < count;
        }

        public void Reset()
        {
            m_index = -1;
        }
    }
}
