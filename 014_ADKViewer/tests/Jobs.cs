/*
 * Drives the viewer's main form end to end. Each test builds Form1 with file names as command-line
 * arguments and reaches its private fields, menu items and handlers by reflection. It pumps the
 * message loop with Application.DoEvents so the form reacts as it would to a user. Dialogs that
 * would block a test are closed from a timer inside answering, which also records their titles.
 * Recent files persist under the current user's registry key, which is deleted around each test.
 * stop closes the form and disposes its session before any new start.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Dravarel.Adk.UI;
using Microsoft.Win32;
using Xunit;

// the forms of Mono's WinForms share one X connection: one test at a time
[assembly: CollectionBehavior( DisableTestParallelization = true )]

namespace ADKViewer.Tests
{
	/// <summary>
	/// The viewer's jobs through Form1, on the example drawings: Sample.man (window Plan with the
	/// saved views Whole and Left room, window Walls only with All walls) and Second.man (window
	/// Site, view Site).
	/// </summary>
	public class Jobs : IDisposable
	{
		/// <summary>
		/// These are full paths because tree node texts, the window title and recent-file items are
		/// compared against them.
		/// </summary>
		static readonly string sample = Path.GetFullPath( "Sample.man" ), second = Path.GetFullPath( "Second.man" );
		/// <summary>
		/// Selects private instance members: Form1's fields and handlers, and Control's protected
		/// mouse methods.
		/// </summary>
		const BindingFlags own = BindingFlags.NonPublic | BindingFlags.Instance;
		Form1 form;

		// each test starts with no recent files, and leaves none
		public Jobs() { forget(); }

		public void Dispose() { stop(); forget(); }

		/// <summary>
		/// With false, a missing key is not an error, so the first run needs no key to delete.
		/// </summary>
		static void forget() { Registry.CurrentUser.DeleteSubKeyTree( @"Software\Dravarel\MicroGDS Viewer", false ); }

		void stop()
		{
			if( form != null ) {
				if( !form.IsDisposed ) form.Close();
				// This runs even when the form is already disposed, as after FileExit, so the
				// session is disposed in every case.
				get<Session>( "sessionServices" ).Dispose();
			}
		}

		void start( params string[] args )
		{
			// A test that starts twice closes the first form before making the second, as the
			// recent-files test does to see what persisted.
			stop();
			form = new Form1( args );
			form.Show();
			// Lets the load and first paint happen before assertions read the form.
			Application.DoEvents();
		}

		/// <summary>
		/// A misspelt name makes GetField return null, and the call then fails with a
		/// NullReferenceException.
		/// </summary>
		T get<T>( string field ) { return (T)typeof( Form1 ).GetField( field, own ).GetValue( form ); }
		object call( string method, params object[] args ) { return typeof( Form1 ).GetMethod( method, own ).Invoke( form, args ); }
		TreeView tree { get { return get<TreeView>( "docView1" ); } }
		Dravarel.Adk.UI.Controls.ViewerWithControls viewer { get { return get<Dravarel.Adk.UI.Controls.ViewerWithControls>( "viewer1" ); } }
		/// <summary>
		/// PerformClick raises Click synchronously, and DoEvents then handles any messages the
		/// handler posted.
		/// </summary>
		void click( string menuItem ) { get<MenuItem>( menuItem ).PerformClick(); Application.DoEvents(); }

		/// <summary>Runs action, closing each dialog it opens after look has seen it; gives their titles.</summary>
		List<string> answering( Action action, Action<Form> look = null )
		{
			var titles = new List<string>();
			// A WinForms timer ticks on the UI thread, so it fires while a modal ShowDialog inside
			// action is pumping messages, and closing the dialog ends that loop.
			var timer = new Timer { Interval = 100 };
			timer.Tick += delegate {
				// ToArray copies the matching forms first, because closing a form removes it from
				// OpenForms during the loop.
				foreach( Form f in Application.OpenForms.Cast<Form>().Where( f => f != form && f.Visible ).ToArray() ) {
					titles.Add( f.Text );
					if( look != null ) look( f );
					f.Close();
				}
			};
			timer.Start();
			// Disposing in finally stops the ticks even when action throws.
			try { action(); } finally { timer.Dispose(); }
			return titles;
		}

		/// <summary>
		/// The names are sorted so comparisons don't depend on the order of the tree's nodes.
		/// </summary>
		static string[] names( TreeNodeCollection nodes ) { return nodes.Cast<TreeNode>().Select( n => n.Text ).OrderBy( n => n ).ToArray(); }
		TreeNode node( params string[] path )
		{
			TreeNodeCollection nodes = tree.Nodes;
			TreeNode n = null;
			foreach( string name in path ) {
				// Single throws unless exactly one child has the name, so each path must be unique
				// at every level.
				n = nodes.Cast<TreeNode>().Single( c => c.Text == name );
				nodes = n.Nodes;
			}
			return n;
		}

		[Fact]
		public void StartsEmptyAndExits()
		{
			start();
			Assert.Equal( "MicroGDS Viewer", form.Text );
			Assert.Empty( tree.Nodes );
			Assert.False( get<MenuItem>( "FileClose" ).Enabled );
			Assert.False( get<MenuItem>( "menuFile1" ).Visible );
			click( "FileExit" );
			Assert.True( form.IsDisposed );
		}

		[Fact]
		public void OpensDrawingsFromTheCommandLineAndByDropIntoTheTree()
		{
			start( sample );
			Assert.Equal( new[] { sample }, names( tree.Nodes ) );
			Assert.Equal( new[] { "Plan", "Walls only" }, names( node( sample ).Nodes ) );
			Assert.Equal( new[] { "Left room", "Whole" }, names( node( sample, "Plan" ).Nodes ) );
			Assert.Equal( "Plan", viewer.Window.Name );
			// The title joins program, file, window and view with " - ". Whole is the view shown
			// after opening.
			Assert.Equal( "MicroGDS Viewer - " + sample + " - Plan - Whole", form.Text );

			var data = new DataObject();
			// The drop carries an array of paths under the FileNameW format.
			data.SetData( "FileNameW", new[] { second } );
			var drag = new DragEventArgs( data, 0, 0, 0, DragDropEffects.All, DragDropEffects.None );
			call( "docView1_DragEnter", tree, drag );
			// A real drop only reaches DragDrop if DragEnter sets an effect other than None.
			Assert.Equal( DragDropEffects.Copy, drag.Effect );
			call( "docView1_DragDrop", tree, drag );
			Assert.Equal( new[] { sample, second }, names( tree.Nodes ) );
			Assert.Equal( "Site", viewer.Window.Name );
		}

		[Fact]
		public void OpeningAnOpenDrawingAgainSelectsIt()
		{
			start( sample, second );
			// The string array is wrapped in an object array so Invoke passes it as DocOpen's
			// single argument. Otherwise array covariance would spread it out as the argument list
			// itself.
			call( "DocOpen", new object[] { new[] { sample } } );
			Assert.Equal( new[] { sample, second }, names( tree.Nodes ) );
			// The tree still holds the two drawings, and the viewer goes back to Sample's Plan
			// window.
			Assert.Equal( "Plan", viewer.Window.Name );
		}

		[Fact]
		public void SelectingASavedViewOrWindowShowsIt()
		{
			start( sample );
			tree.SelectedNode = node( sample, "Plan", "Left room" );
			Application.DoEvents();
			Assert.Equal( 2500, viewer.View.Center.X, 3 );
			Assert.Equal( "MicroGDS Viewer - " + sample + " - Plan - Left room", form.Text );
			// Only the shown view gets the drawn image, and the window's other saved view keeps
			// the not-drawn one.
			Assert.Equal( (int)Form1.TreeViewImages.Vue2DIsDrawn, node( sample, "Plan", "Left room" ).ImageIndex );
			Assert.Equal( (int)Form1.TreeViewImages.VueIsNotDrawn, node( sample, "Plan", "Whole" ).ImageIndex );

			tree.SelectedNode = node( sample, "Walls only" );
			Application.DoEvents();
			Assert.Equal( "Walls only", viewer.Window.Name );
			Assert.Equal( (int)Form1.TreeViewImages.Vue2DIsDrawn, node( sample, "Walls only", "All walls" ).ImageIndex );
			// Selecting a window shows its saved view All walls. Plan, no longer shown, gets the
			// window-not-drawn image.
			Assert.Equal( (int)Form1.TreeViewImages.WndIsNotDrawn, node( sample, "Plan" ).ImageIndex );
		}

		[Fact]
		public void ViewMenuZoomsToTheExtentExpandsAndStepsThroughTheHistory()
		{
			start( sample );
			tree.SelectedNode = node( sample, "Plan", "Left room" );
			Application.DoEvents();
			Assert.True( get<MenuItem>( "Shreddie" ).Enabled );
			click( "Shreddie" );
			// the drawing's extent is (0,0)..(12000,8000)
			Assert.Equal( 6000, viewer.View.Center.X, 0 );
			Assert.Equal( 4000, viewer.View.Center.Y, 0 );
			// PrevView goes back to Left room, centred at x = 2500, and NextView returns to the
			// extent.
			click( "PrevView" );
			Assert.Equal( 2500, viewer.View.Center.X, 3 );
			click( "NextView" );
			Assert.Equal( 6000, viewer.View.Center.X, 0 );
			Assert.False( viewer.View.ExpandView );
			click( "ExpandView" );
			Assert.True( viewer.View.ExpandView );
		}

		/// <summary>
		/// Spins while pumping messages so timers and hover handling keep running, which
		/// Thread.Sleep would block.
		/// </summary>
		static void wait( int ms ) { DateTime until = DateTime.Now.AddMilliseconds( ms ); while( DateTime.Now < until ) Application.DoEvents(); }

		/// <summary>The pointer moved to a model point and clicked there: the click takes the snap its hover found.</summary>
		void pick( Dravarel.Adk.Point model )
		{
			// The Viewer hosted inside viewer1 is what receives the mouse events, and Single
			// requires exactly one.
			Control inner = get<Control>( "viewer1" ).Controls.OfType<Dravarel.Adk.UI.Controls.Viewer>().Single();
			// The model point becomes display coordinates, rounded to whole pixels for
			// MouseEventArgs.
			Dravarel.Adk.Point d = viewer.ToDisplay( model );
			var e = new MouseEventArgs( MouseButtons.Left, 1, (int)Math.Round( d.X ), (int)Math.Round( d.Y ), 0 );
			Action<string> raise = m => typeof( Control ).GetMethod( m, own ).Invoke( inner, new object[] { e } );
			raise( "OnMouseMove" );
			wait( 200 );
			raise( "OnMouseDown" );
			raise( "OnMouseUp" );
			// past the double-click wait, so the next press is a new click
			wait( SystemInformation.DoubleClickTime + 100 );
		}

		[Fact]
		public void ZoomRectangleTakesCornersInEmptySpace()
		{
			start( sample );
			click( "Lollipop" );
			// both corners in the left room, away from every line
			Assert.Empty( answering( () => { pick( new Dravarel.Adk.Point( 1000, 5000, 0 ) ); pick( new Dravarel.Adk.Point( 4000, 7000, 0 ) ); } ) );
			// The corners (1000,5000) and (4000,7000) have their centre at (2500,6000). The ±50
			// ranges allow for pixel rounding.
			Assert.InRange( viewer.View.Center.X, 2450, 2550 );
			Assert.InRange( viewer.View.Center.Y, 5950, 6050 );
			// The picked rectangle is 3000 wide, and the zoomed view ends up narrower than 4000.
			Assert.True( viewer.View.Width < 4000 );
		}

		/// <summary>Prints the shown view onto a bitmap page through the print handler.</summary>
		Bitmap printed( string colorMode )
		{
			FieldInfo mode = typeof( Form1 ).GetField( "PrintColorMode", own );
			// Parsing against the field's own type lets the test name a colour mode without naming
			// its enum.
			mode.SetValue( form, Enum.Parse( mode.FieldType, colorMode ) );
			var page = new Bitmap( 600, 400 );
			using( Graphics g = Graphics.FromImage( page ) ) {
				g.Clear( Color.White );
				var bounds = new Rectangle( 0, 0, 600, 400 );
				// The handler draws into the page's Graphics. The sender and page settings are
				// null.
				call( "printDocument1_PrintPage", null, new PrintPageEventArgs( g, bounds, bounds, null ) );
			}
			return page;
		}

		/// <summary>
		/// A pixel counts as coloured when its highest and lowest channels differ by more than 60.
		/// So (200,40,40) counts, while greys and black never do.
		/// </summary>
		static bool coloured( Color c ) { return Math.Max( c.R, Math.Max( c.G, c.B ) ) - Math.Min( c.R, Math.Min( c.G, c.B ) ) > 60; }

		static IEnumerable<Color> pixels( Bitmap b )
		{
			for( int y = 0; y < b.Height; y++ )
				for( int x = 0; x < b.Width; x++ )
					yield return b.GetPixel( x, y );
		}

		[Fact]
		public void PrintsTheViewInBlackOrColour()
		{
			start( sample );
			using( Bitmap black = printed( "ForceBlack" ) ) {
				// The black print has dark pixels and no coloured ones.
				Assert.Contains( pixels( black ), c => c.R < 100 && c.G < 100 && c.B < 100 );
				Assert.DoesNotContain( pixels( black ), coloured );
			}
			using( Bitmap colour = printed( "ForceColor" ) ) {
				Assert.Contains( pixels( colour ), coloured );
			}
		}

		[Fact]
		public void RecentFilesReopenADrawingAndAreKeptForTheNextStart()
		{
			start( sample, second );
			// The most recent file comes first: second was opened last, so it is item 1.
			Assert.Equal( "&1 " + second, get<MenuItem>( "menuFile1" ).Text );
			Assert.Equal( "&2 " + sample, get<MenuItem>( "menuFile2" ).Text );
			Assert.False( get<MenuItem>( "menuFile3" ).Visible );
			click( "FileClose" );
			Assert.Equal( new[] { sample }, names( tree.Nodes ) );
			// After second is closed, item 1 still names it, and clicking that item reopens it.
			click( "menuFile1" );
			Assert.Equal( new[] { sample, second }, names( tree.Nodes ) );

			// A fresh form reads the list back from the registry, since forget runs only when a
			// test begins and ends.
			start();
			Assert.Equal( "&1 " + second, get<MenuItem>( "menuFile1" ).Text );
			Assert.True( get<MenuItem>( "menuFile2" ).Visible );
		}

		[Fact]
		public void AFileThatIsNoDrawingIsReportedInTheMessageList()
		{
			string notes = Path.Combine( Path.GetTempPath(), "adkviewer-notes.man" );
			File.WriteAllText( notes, "not a drawing" );
			// start runs inside answering because the error box appears while the form opens the
			// file.
			List<string> boxes = answering( () => start( notes ) );
			Assert.Equal( new[] { "Cannot Open Drawing" }, boxes );
			Assert.Empty( tree.Nodes );
			StatusBarPanel icon = get<StatusBarPanel>( "statusBarErrorIcon" );
			// After the failure the status bar shows ErrorIcon. Clicking the panel opens the
			// message list and turns the icon to InfoIcon.
			Assert.Same( get<Icon>( "ErrorIcon" ), icon.Icon );

			string[] shown = null;
			boxes = answering(
				() => call( "statusBar1_PanelClick", null, new StatusBarPanelClickEventArgs( icon, MouseButtons.Left, 1, 0, 0 ) ),
				f => shown = f.Controls.OfType<TextBox>().Single().Lines );
			Assert.Equal( new[] { "Messages" }, boxes );
			Assert.Contains( shown, line => line.StartsWith( "Cannot Open Drawing - " ) );
			Assert.Same( get<Icon>( "InfoIcon" ), icon.Icon );
		}

		[Fact]
		public void HelpLooksBesideTheProgramAndAboutShowsTheBuildAndTheHomePage()
		{
			start();
			// Any box the help attempt opens is closed. Only the path it looked for is checked.
			answering( () => click( "HelpHelp" ) );
			Assert.Equal( Path.Combine( Path.GetDirectoryName( Application.ExecutablePath ), "MGDSViewer.chm" ), get<string>( "HelpFilePath" ) );
			string link = null;
			List<string> boxes = answering( () => click( "HelpAbout" ), f => link = f.Controls.OfType<LinkLabel>().Single().Text );
			Assert.Equal( new[] { "About MicroGDS Viewer" }, boxes );
			Assert.Equal( "https://www.dravarel.com/", link );
		}

		[Fact]
		public void ClosingTheDrawingEmptiesTheViewerAndTitle()
		{
			start( sample );
			click( "FileClose" );
			Assert.Empty( tree.Nodes );
			Assert.Null( viewer.Window );
			Assert.Equal( "MicroGDS Viewer", form.Text );
			// Closing the only drawing also removes its document from the session.
			Assert.Equal( 0, get<Session>( "sessionServices" ).Documents.Count );
		}
	}
}
