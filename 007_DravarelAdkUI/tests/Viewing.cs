using System;
using System.Collections;
using System.Drawing;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Dravarel.Adk;
using Dravarel.Adk.UI;
using Dravarel.Adk.UI.Controls;
using Xunit;
using Point = Dravarel.Adk.Point;
using View = Dravarel.Adk.View;

// the viewers and forms of the tests share one Windows Forms thread
[assembly: CollectionBehavior( DisableTestParallelization = true )]

namespace Dravarel.Adk.UI.Tests
{
	/// <summary>
	/// The viewer jobs on a drawing made through 006's API over the kernel stand-in: one window
	/// whose default view shows (-500,-250)..(500,250), one line from (0,0) to (1000,500).
	/// </summary>
	public class Viewing : IDisposable
	{
		readonly Session session = new Session();
		readonly Window window;
		readonly Layer layer;
		readonly Form form = new Form();
		readonly Viewer viewer = new Viewer();
		static readonly Point far = new Point( 1000, 500, 0 );

		public Viewing()
		{
			Document doc = Document.Create( session, "viewing" );
			window = Window.Create( doc, "Plan" );
			layer = Layer.Create( doc, "Lines" );
			Phase.Create( window, null, layer.LinkNumber, PhaseStatus.Editable );
			View view = new View();
			view.Center = new Point( 0, 0, 0 );
			view.Width = 1000;
			view.Height = 500;
			window.SetDefaultSavedView( SavedView.Create( window, "Home", view ) );
			PlainObj obj = PlainObj.Create( layer, null, "LINE" );
			LinePrimitive.Create( obj, null, new Polyline( new double[] { 0, 0, 0, 0, 0, 0, 0, far.X, far.Y, far.Z } ), null );
			viewer.Size = new Size( 400, 200 );
			form.Controls.Add( viewer );
			form.Show();
			viewer.Window = window;
			Application.DoEvents();
		}

		public void Dispose()
		{
			// a processor's pending double-click timer must not reach the disposed viewer
			if( viewer.CommandProcessor != null )
				( (IDisposable)viewer.CommandProcessor ).Dispose();
			form.Dispose();
			session.Dispose();
		}

		static void raise( Control c, string method, EventArgs e )
		{
			typeof( Control ).GetMethod( method, BindingFlags.NonPublic | BindingFlags.Instance ).Invoke( c, new object[] { e } );
		}

		static void pump( int milliseconds )
		{
			DateTime until = DateTime.Now.AddMilliseconds( milliseconds );
			while( DateTime.Now < until )
				Application.DoEvents();
		}

		/// <summary>The pointer moves to the model point and rests there.</summary>
		MouseEventArgs hover( Point model, int milliseconds )
		{
			Point d = viewer.ToDisplay( model );
			MouseEventArgs e = new MouseEventArgs( MouseButtons.Left, 1, (int)Math.Round( d.X ), (int)Math.Round( d.Y ), 0 );
			raise( viewer, "OnMouseMove", e );
			pump( milliseconds );
			return e;
		}

		void click( Point model )
		{
			// the pointer moves there first: a click takes the snap its hover found
			MouseEventArgs e = hover( model, 200 );
			raise( viewer, "OnMouseDown", e );
			raise( viewer, "OnMouseUp", e );
			// past the double-click wait, so the next press is a new click
			pump( SystemInformation.DoubleClickTime + 100 );
		}

		/// <summary>A processor whose view shows (-700,-100)..(1700,1100) at 6 units a pixel, running a command of one step.</summary>
		CommandStep start()
		{
			CommandProcessor processor = new CommandProcessor();
			processor.SnapFailed += delegate( object s, SnapFailedEventArgs e ) { e.Handled = true; };
			viewer.CommandProcessor = processor;
			View v = viewer.View;
			v.Center = new Point( 500, 500, 0 );
			v.Width = 2400;
			v.Height = 1200;
			viewer.SetView( v );
			Command command = new Command();
			CommandStep step = new CommandStep();
			command.CurrentStep = step;
			processor.Start( command, 0 );
			return step;
		}

		[Fact]
		public void ViewerShowsTheWindowsViewAndConvertsModelToDisplayAndBack()
		{
			Assert.Equal( 0, viewer.View.Center.X, 6 );
			Assert.Equal( 0, viewer.View.Center.Y, 6 );
			Rectangle inner = viewer.InnerRectangle;
			Point centre = viewer.ToDisplay( new Point( 0, 0, 0 ) );
			Assert.Equal( inner.X + inner.Width / 2.0, centre.X, 0 );
			Assert.Equal( inner.Y + inner.Height / 2.0, centre.Y, 0 );
			Point back = viewer.ToModel( viewer.ToDisplay( new Point( 100, 50, 0 ) ) );
			Assert.Equal( 100, back.X, 6 );
			Assert.Equal( 50, back.Y, 6 );
		}

		[Fact]
		public void ZoomExtentFitsTheDrawing()
		{
			ZoomExtentToolbarButton.ZoomExtent( viewer );
			View v = viewer.View;
			Assert.Equal( 500, v.Center.X, 6 );
			Assert.Equal( 250, v.Center.Y, 6 );
			Assert.True( v.Width >= 1000 - 1e-6 && v.Height >= 500 - 1e-6 );
			Assert.True( v.Width < 1000 * 1.5 || v.Height < 500 * 1.5 );
		}

		[Fact]
		public void ViewHistoryStepsBackAndForward()
		{
			ViewHistory history = new ViewHistory();
			history.Viewer = viewer;
			// the Previous button is given its history before it is put on a toolbar
			PreviousViewToolbarButton back = new PreviousViewToolbarButton();
			back.ViewHistory = history;
			ToolBar bar = new ToolBar();
			bar.Buttons.Add( back );
			View a = viewer.View;
			View b = a;
			b.Center = new Point( 300, 0, 0 );
			viewer.SetView( b );
			Assert.True( history.PreviousExists && back.Enabled );
			typeof( ToolBar ).GetMethod( "OnButtonClick", BindingFlags.NonPublic | BindingFlags.Instance ).Invoke( bar, new object[] { new ToolBarButtonClickEventArgs( back ) } );
			Assert.Equal( 0, viewer.View.Center.X, 6 );
			Assert.True( history.NextExists );
			history.Next();
			Assert.Equal( 300, viewer.View.Center.X, 6 );
			// a history cut to nothing keeps no view
			history.Capacity = 0;
			Assert.False( history.PreviousExists || history.NextExists );
		}

		[Fact]
		public void MenuItemsFollowTheViewerAndTheirCommand()
		{
			ZoomExtentMenuItem extent = new ZoomExtentMenuItem();
			extent.Viewer = viewer;
			Assert.True( extent.Enabled );
			extent.Viewer = null;
			Assert.False( extent.Enabled );
			viewer.CommandProcessor = new CommandProcessor();
			ZoomRectangleMenuItem zoom = new ZoomRectangleMenuItem();
			zoom.CommandProcessor = viewer.CommandProcessor;
			zoom.Viewer = viewer;
			// the first click starts the command, the second finishes it
			zoom.PerformClick();
			Assert.True( zoom.Checked );
			zoom.PerformClick();
			Assert.False( zoom.Checked );
		}

		[Fact]
		public void WheelRollZoomsInAboutThePointer()
		{
			MouseWheelRoll roll = new MouseWheelRoll();
			roll.Viewer = viewer;
			Rectangle inner = viewer.InnerRectangle;
			int x = inner.X + inner.Width / 4, y = inner.Y + inner.Height / 4;
			Point before = viewer.AdjustToDrawing( x, y );
			double width = viewer.View.Width;
			raise( viewer, "OnMouseWheel", new MouseEventArgs( MouseButtons.None, 0, x, y, 120 ) );
			Assert.True( viewer.View.Width < width );
			Point after = viewer.AdjustToDrawing( x, y );
			Assert.Equal( before.X, after.X, 0 );
			Assert.Equal( before.Y, after.Y, 0 );
		}

		[Fact]
		public void ClickSnapsToTheNearVertex()
		{
			CommandProcessor processor = new CommandProcessor();
			processor.SnapFailed += delegate( object s, SnapFailedEventArgs e ) { e.Handled = true; };
			viewer.CommandProcessor = processor;
			Command command = new Command();
			CommandStep step = new CommandStep();
			step.HitGeometry = HitGeometry.LineVertexNumber;
			command.CurrentStep = step;
			Hit hit = null;
			step.Snap += delegate( object s, SnapEventArgs e ) { hit = e.Hit; };
			processor.Start( command, 0 );

			Point d = viewer.ToDisplay( far );
			MouseEventArgs press = new MouseEventArgs( MouseButtons.Left, 1, (int)d.X + 2, (int)d.Y - 1, 0 );
			raise( viewer, "OnMouseDown", press );
			raise( viewer, "OnMouseUp", press );
			Assert.NotNull( hit );
			Assert.Equal( far, hit.Position );
			Assert.Equal( 1, hit.LineVertexNumber );
		}

		[Fact]
		public void ZoomRectangleCommandShowsTheRectanglePicked()
		{
			CommandProcessor processor = new CommandProcessor();
			processor.SnapFailed += delegate( object s, SnapFailedEventArgs e ) { e.Handled = true; };
			viewer.CommandProcessor = processor;
			ZoomExtentToolbarButton.ZoomExtent( viewer );
			// twice the extent, so that both corners lie inside the viewer's space for snaps
			View wide = viewer.View;
			wide.Width *= 2;
			wide.Height *= 2;
			viewer.SetView( wide );
			ZoomRectangle command = new ZoomRectangle();
			command.Viewer = viewer;
			processor.Start( command, 100 );
			click( new Point( 0, 0, 0 ) );
			click( far );
			View v = viewer.View;
			Assert.Equal( 500, v.Center.X, 3 );
			Assert.Equal( 250, v.Center.Y, 3 );
			Assert.True( v.Width >= 1000 - 1e-3 && v.Height >= 500 - 1e-3 );
		}

		[Fact]
		public void TracingFollowsTheLineBackForwardsAndFromACorner()
		{
			LinePrimitive.Create( PlainObj.Create( layer, null, "L" ), null,
				new Polyline( new double[] { 0, 0, 0, 0, 0, 0, 0, 1000, 0, 0, 0, 0, 0, 0, 1000, 1000, 0 } ), null );
			CommandStep step = start();
			step.HitGeometry = HitGeometry.LineSegmentPosition;
			step.Tracing = Tracing.Continuous;
			SnapEventArgs hovered = null;
			step.HoverSnap += delegate( object s, SnapEventArgs e ) { hovered = e; };
			// from, to, forwards: back along the line, forwards across the corner, from the corner
			double[][] traces = { new double[] { 1000, 500, 500, 0, 0 }, new double[] { 800, 0, 1000, 300, 1 },
				new double[] { 1000, 0, 500, 0, 0 } };
			foreach( double[] t in traces )
			{
				step.TraceFrom = new Point( t[0], t[1], 0 );
				hovered = null;
				hover( new Point( t[2], t[3], 0 ), 200 );
				Assert.NotNull( hovered );
				Assert.Equal( new Point( t[0], t[1], 0 ), hovered.TraceHit0.Position );
				Assert.True( ( hovered.Hit.Position - new Point( t[2], t[3], 0 ) ).Length < 6 );
				Assert.Equal( t[4] == 1, hovered.TraceForwards );
			}
			// a click on another line, which no path joins to the trace's start, finds nothing
			linesAB();
			Hit clicked = null;
			step.Snap += delegate( object s, SnapEventArgs e ) { clicked = e.Hit; };
			step.TraceFrom = new Point( 500, 250, 0 );
			click( new Point( 200, 300, 0 ) );
			Assert.Null( clicked );
		}

		/// <summary>LINE_A from (100,300) to (300,300) and LINE_B from (450,80) to (450,250).</summary>
		void linesAB()
		{
			LinePrimitive.Create( PlainObj.Create( layer, null, "A" ), null,
				new Polyline( new double[] { 100, 300, 0, 0, 0, 0, 0, 300, 300, 0 } ), null );
			LinePrimitive.Create( PlainObj.Create( layer, null, "B" ), null,
				new Polyline( new double[] { 450, 80, 0, 0, 0, 0, 0, 450, 250, 0 } ), null );
		}

		[Fact]
		public void GuidesFromTheLinesRestedOnFlashAndTakeTheSnap()
		{
			linesAB();
			CommandStep step = start();
			Hit hit = null, clicked = null;
			step.HoverSnap += delegate( object s, SnapEventArgs e ) { hit = e.Hit; };
			step.Snap += delegate( object s, SnapEventArgs e ) { clicked = e.Hit; };
			// the guides' flash is painted while it is shown: one overlay more at full opacity
			int shown = 0, most = 0;
			foreach( Overlay o in viewer.Overlays )
				shown++;
			viewer.Paint += delegate
			{
				int n = 0;
				foreach( Overlay o in viewer.Overlays )
					if( o.Opacity == 1 )
						n++;
				most = Math.Max( most, n );
			};
			int rest = SystemInformation.DoubleClickTime * 3 / 2 + 700;
			// resting on LINE_B's segment: its extension, and a parallel through the reference point (0,0)
			hover( new Point( 450, 165, 0 ), rest );
			Assert.True( most > shown );
			// 2 px off a guide is on it
			hover( new Point( 462, 700, 0 ), 200 );
			Assert.Equal( 450, hit.Position.X, 6 );
			hover( new Point( 12, 700, 0 ), 200 );
			Assert.Equal( 0, hit.Position.X, 6 );
			// resting on LINE_B's end waves: guides along the axes through it
			hover( new Point( 450, 250, 0 ), rest );
			hover( new Point( 700, 262, 0 ), 200 );
			Assert.Equal( 250, hit.Position.Y, 6 );
			// and on LINE_A's end: a click 2 px off the horizontal guide through it is on it
			hover( new Point( 300, 300, 0 ), rest );
			click( new Point( 380, 312, 0 ) );
			Assert.Equal( 300, clicked.Position.Y, 6 );
			Assert.True( Math.Abs( clicked.Position.X - 380 ) < 6 );
		}

		/// <summary>The viewer as the screen shows it.</summary>
		Bitmap screen()
		{
			Bitmap b = new Bitmap( viewer.Width, viewer.Height );
			using( Graphics g = Graphics.FromImage( b ) )
				g.CopyFromScreen( viewer.PointToScreen( System.Drawing.Point.Empty ), System.Drawing.Point.Empty, viewer.Size );
			return b;
		}

		/// <summary>Whether the screen differs from what it was around a model point.</summary>
		bool marked( Bitmap before, Point model )
		{
			using( Bitmap now = screen() )
			{
				Point d = viewer.ToDisplay( model );
				for( int x = (int)d.X - 4; x <= d.X + 4; x++ )
					for( int y = (int)d.Y - 4; y <= d.Y + 4; y++ )
						if( now.GetPixel( x, y ) != before.GetPixel( x, y ) )
							return true;
				return false;
			}
		}

		[Fact]
		public void HoverFeedbackIsShownAtOnceAndReplacesTheLast()
		{
			linesAB();
			LinePrimitive.Create( PlainObj.Create( layer, null, "L" ), null,
				new Polyline( new double[] { 0, 0, 0, 0, 0, 0, 0, 1000, 0, 0, 0, 0, 0, 0, 1000, 1000, 0 } ), null );
			CommandStep step = start();
			step.HitGeometry = HitGeometry.Point | HitGeometry.Curve;
			pump( 200 );
			using( Bitmap before = screen() )
			{
				Point a = new Point( 300, 300, 0 ), b = new Point( 450, 250, 0 );
				hover( a, 300 );
				Assert.True( marked( before, a ) );
				hover( b, 300 );
				Assert.True( marked( before, b ) );
				Assert.False( marked( before, a ) );
				// a hover that finds nothing leaves no marker
				step.HitGeometry = HitGeometry.Obj;
				hover( new Point( 200, 700, 0 ), 300 );
				Assert.False( marked( before, b ) );
				// a trace's path follows the line through its corner, with no chord across it
				step.HitGeometry = HitGeometry.LineSegmentPosition;
				step.Tracing = Tracing.Continuous;
				step.TraceFrom = far;
				hover( new Point( 500, 0, 0 ), 300 );
				Assert.True( marked( before, new Point( 1000, 0, 0 ) ) );
				Assert.False( marked( before, new Point( 750, 250, 0 ) ) );
			}
			// the viewer hovered over hears keys and the wheel through a message filter, until it is closed
			ArrayList filters = (ArrayList)typeof( Application ).GetField( "message_filters", BindingFlags.NonPublic | BindingFlags.Static ).GetValue( null );
			Assert.Contains( viewer, filters.Cast<object>() );
			viewer.Dispose();
			Assert.DoesNotContain( viewer, filters.Cast<object>() );
		}

		[Fact]
		public void PlotterDrawsTheWindowOnAPage()
		{
			using( Bitmap page = new Bitmap( 200, 100 ) )
			using( Graphics g = Graphics.FromImage( page ) )
			using( Plotter plotter = new Plotter() )
			{
				g.Clear( Color.White );
				plotter.Window = window;
				plotter.View = viewer.View;
				plotter.Draw( g, new RectangleF( 0, 0, 200, 100 ) );
				int inked = 0;
				for( int x = 0; x < 200; x++ )
					for( int y = 0; y < 100; y++ )
						if( page.GetPixel( x, y ).ToArgb() != Color.White.ToArgb() )
							inked++;
				Assert.True( inked > 0 );
			}
		}
	}
}
