/*
 * A component that draws a window into a rectangle of a Graphics. It hands the window, display
 * settings and view it holds to PlotterImp. The static helpers forward paper-geometry queries for
 * a Graphics. After Dispose, the property accessors throw ObjectDisposedException and the window
 * and settings references are dropped.
 */
using System;

using System.ComponentModel;
using System.Drawing;

using Dravarel.Adk;
using Dravarel.Adk.UI;
using Dravarel.AdkImp;

namespace Dravarel.Adk.UI
{
	/// <summary>
	/// Draws a window within a rectangle.
	/// </summary>
	public class Plotter : System.ComponentModel.Component, IDisplayer
	{
		public Plotter()
		{
			// Settings start non-null, and the setter rejects null, so they stay non-null until
			// disposal.
			m_settings = new DisplaySettings();
		}
		
		/// <summary>
		/// Draws the graphic for the plotter
		/// </summary>
		public void Draw(Graphics graphics, RectangleF viewport)
		{
			// The viewport is passed as left, top, width and height. Draw does not consult the
			// disposed flag.
			PlotterImp.Draw( m_window, m_settings, m_view, graphics, viewport.Left, viewport.Top, viewport.Width, viewport.Height );
		}

		/// <summary>
		/// Return the paper origin
		/// </summary>
		[Category("Behavior")]
		[Description("Return the location of the paper origin in world coordinates")]
		public static PointF PaperOrigin(Graphics graphics)
		{
			return PlotterImp.PaperOrigin( graphics );
		}
		
		/// <summary>
		/// Return the paper size
		/// </summary>
		[Category("Behavior")]
		[Description("Return the paper edges in page coordinates (not just the printable area)")]
		public static RectangleF PaperPage(Graphics graphics)
		{
			return PlotterImp.PaperPage( graphics );
		}

		/// <summary>
		/// The backing Window.
		/// </summary>
		[Category("Data")]
		[DefaultValue(null)]
		[Description( "The MicroGDS window to be displayed" )]
		public Window Window
		{
			get
			{
				if( m_disposed )
				{
					throw new ObjectDisposedException( "Plotter" );
				}
				return m_window;
			}
			set
			{
				if( m_disposed )
				{
					throw new ObjectDisposedException( "Plotter" );
				}
				m_window = value;
			}
		}
		
		/// <summary>
		/// The Window display settings.
		/// </summary>
		[Category("Appearance")]
		[Description("The display settings to apply")]
		[DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		public DisplaySettings Settings
		{
			get
			{
				if( m_disposed )
				{
					throw new ObjectDisposedException( "Plotter" );
				}
				return m_settings;
			}
			set
			{
				if( m_disposed )
				{
					throw new ObjectDisposedException( "Plotter" );
				}
				if( value == null )
					throw new ArgumentNullException();
				m_settings = value;
			}
		}

		/// <summary>
		/// The display viewport.
		/// </summary>
		[Category("Behavior")]
		[Description( "The current View applied to the Window" )]
		public View View
		{
			get
			{
				if( m_disposed )
				{
					throw new ObjectDisposedException( "Plotter" );
				}
				return m_view;
			}
			set
			{
				if( m_disposed )
				{
					throw new ObjectDisposedException( "Plotter" );
				}
				m_view = value;
			}
		}

		/// <summary>
		/// ShouldSerializeView and ResetView follow the designer's naming convention. View is
		/// written out only when it differs from default(View), and reset returns it to
		/// default(View).
		/// </summary>
		private bool ShouldSerializeView()
		{
			return m_view != default(View);
		}

		private void ResetView()
		{
			m_view = default(View);
		}

		protected override void Dispose( bool disposing )
		{
			// Only the first call clears state, so repeated Dispose calls are harmless.
			if( !m_disposed )
			{
				m_disposed = true;
				m_window = null;
				m_settings = null;
			}
		}

		private bool m_disposed;
		private Window m_window;
		private DisplaySettings m_settings;
		private View m_view;
	}

}
