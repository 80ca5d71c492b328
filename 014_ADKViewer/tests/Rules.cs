/*
 * Tests the recent-files menu, the window title and the message list against a Form1 built with no
 * arguments, nine menu items and one separator. xUnit makes a new instance of this class for each
 * test, so every test gets its own form. Dispose frees that form afterwards, first disposing its
 * private sessionServices field, which it reaches by reflection. SetTitle is private as well and
 * is called through reflection.
 */
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace ADKViewer.Tests
{
	/// <summary>The rules the jobs rest on: the recent-files menu, the title and the message list.</summary>
	public class Rules : System.IDisposable
	{
		readonly Form1 form = new Form1( new string[0] );
		readonly MenuItem[] items = Enumerable.Range( 0, 9 ).Select( i => new MenuItem() ).ToArray();
		readonly MenuItem separator = new MenuItem();

		public void Dispose()
		{
			((System.IDisposable)typeof( Form1 ).GetField( "sessionServices", BindingFlags.NonPublic | BindingFlags.Instance ).GetValue( form )).Dispose();
			form.Dispose();
		}

		/// <summary>
		/// Gives the texts of the visible items in menu order; slots the list did not fill stay
		/// hidden.
		/// </summary>
		string[] shown() { return items.Where( i => i.Visible ).Select( i => i.Text ).ToArray(); }

		[Fact]
		public void RecentFilesPutTheLatestFirstOnceEachAndLabelThemByNumber()
		{
			// The null and empty names are expected to be dropped, so the two real files get
			// labels &1 and &2 in the order given, with room for three.
			var list = new RecentFilesList( form, 3, new[] { "a.man", null, "", "b.man" }, items, separator );
			Assert.Equal( new[] { "&1 a.man", "&2 b.man" }, shown() );
			list.Add( "c.man" );
			// Adding b.man again moves it to the front instead of listing it twice, so the order
			// becomes b, c, a.
			list.Add( "b.man" );
			Assert.Equal( new[] { "b.man", "c.man", "a.man" }, list.GetFiles() );
			// With room for three, d.man goes first and a.man, the oldest, no longer shows.
			list.Add( "d.man" );
			// the menu shows as many as it was given room for
			Assert.Equal( new[] { "&1 d.man", "&2 b.man", "&3 c.man" }, shown() );
			// File maps a menu item back to its path without the &n prefix; the separator is not a
			// file slot and gives an empty string.
			Assert.Equal( "b.man", list.File( items[1] ) );
			Assert.Equal( "", list.File( separator ) );
			foreach( string f in list.GetFiles() ) {
				list.Remove( f );
			}
			// Once every file is removed, all items and the separator are expected to be hidden.
			Assert.Empty( shown() );
			Assert.False( separator.Visible );
		}

		[Fact]
		public void TheNinthRecentFileGivesBackItsWholePath()
		{
			// Nine paths fill every slot, so the last item, labelled &9, must give back its whole
			// path, slashes included.
			string[] files = Enumerable.Range( 1, 9 ).Select( i => "/drawings/d" + i + ".man" ).ToArray();
			var list = new RecentFilesList( form, 9, files, items, separator );
			Assert.Equal( "&9 /drawings/d9.man", items[8].Text );
			Assert.Equal( "/drawings/d9.man", list.File( items[8] ) );
		}

		[Fact]
		public void TitleNamesTheDocumentWindowAndViewAfterTheProgram()
		{
			MethodInfo setTitle = typeof( Form1 ).GetMethod( "SetTitle", BindingFlags.NonPublic | BindingFlags.Instance );
			// The three parts follow the program name, joined by " - "; when all three are empty,
			// only the bare name is left.
			setTitle.Invoke( form, new object[] { "Sample", "Plan", "Whole" } );
			Assert.Equal( "MicroGDS Viewer - Sample - Plan - Whole", form.Text );
			setTitle.Invoke( form, new object[] { "", "", "" } );
			Assert.Equal( "MicroGDS Viewer", form.Text );
		}

		[Fact]
		public void MessageListIndentsFollowingLinesAndIsUnreadUntilCleared()
		{
			var messages = new MessageList();
			// AddQuietly leaves the list counted as seen, while Add marks it unread.
			messages.AddQuietly( "status" );
			Assert.True( messages.SeenMessages );
			// A message with a newline is split into lines, and each line after the first is
			// indented by four spaces.
			messages.Add( "Cannot Open Drawing - x.man\nnot a drawing" );
			Assert.False( messages.SeenMessages );
			Assert.Equal( new[] { "status", "Cannot Open Drawing - x.man", "    not a drawing" }, messages.Messages );
			// Messages is expected to hand out a copy, so writing to it leaves the list unchanged.
			messages.Messages[0] = "changed";
			Assert.Equal( "status", messages.Messages[0] );
			// Clear empties the list and counts it as seen again.
			messages.Clear();
			Assert.Equal( 0, messages.Count );
			Assert.True( messages.SeenMessages );
		}
	}
}
