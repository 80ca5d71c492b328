using System;
using System.Drawing;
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
		readonly Form form = new Form();
		readonly Viewer viewer = new Viewer();
		static readonly Point far = new Point( 1000, 500, 0 );

		public Viewing()
		{
			Document doc = Document.Create( session, "viewing" );
			window = Window.Create( doc, "Plan" );
			Layer layer = Layer.Create( doc, "Lines" );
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

		void click( Point model )
		{
			Point d = viewer.ToDisplay( model );
			MouseEventArgs e = new MouseEventArgs( MouseButtons.Left, 1, (int)Math.Round( d.X ), (int)Math.Round( d.Y ), 0 );
			// the pointer moves there first: a click takes the snap its hover found
			raise( viewer, "OnMouseMove", e );
			DateTime hovered = DateTime.Now.AddMilliseconds( 200 );
			while( DateTime.Now < hovered )
				Application.DoEvents();
			raise( viewer, "OnMouseDown", e );
			raise( viewer, "OnMouseUp", e );
			// past the double-click wait, so the next press is a new click
			DateTime until = DateTime.Now.AddMilliseconds( SystemInformation.DoubleClickTime + 100 );
			while( DateTime.Now < until )
				Application.DoEvents();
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
			View a = viewer.View;
			View b = a;
			b.Center = new Point( 300, 0, 0 );
			viewer.SetView( b );
			Assert.True( history.PreviousExists );
			history.Previous();
			Assert.Equal( 0, viewer.View.Center.X, 6 );
			Assert.True( history.NextExists );
			history.Next();
			Assert.Equal( 300, viewer.View.Center.X, 6 );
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
