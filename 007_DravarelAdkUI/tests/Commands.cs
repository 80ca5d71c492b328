/*
 * Xunit tests of how a command layers its settings, of Escape around a command's start, and of a
 * horizontal scroll bar's thumb in drawing units. Defaults gives the fallback settings for
 * GetSettings, OnKeyDown and OnStarted are called directly, and the inner scroll bar's protected
 * OnScroll is raised by reflection inside a throwaway form.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using Dravarel.Adk;
using Dravarel.Adk.UI;
using Dravarel.Adk.UI.Controls;
using Xunit;

namespace Dravarel.Adk.UI.Tests
{
	/// <summary>The defaults a command processor hands to a command: fixed values.</summary>
	class Defaults : ICommandSettings
	{
		public bool AllowAxesSnap { get { return false; } }
		public TNSnap AllowNormalSnap { get { return default( TNSnap ); } }
		public TNSnap AllowTangentSnap { get { return default( TNSnap ); } }
		public Cursor Cursor { get { return Cursors.Cross; } }
		public Keys CycleKeyData { get { return Keys.Space; } }
		public bool GridOn { get { return false; } }
		public Vector GridSpacing { get { return new Vector( 1, 1, 0 ); } }
		public HitGeometry HitGeometry { get { return HitGeometry.Obj; } }
		public string HitInclusionList { get { return null; } }
		public SnapEditable HitOnlyEditable { get { return SnapEditable.Modifiable; } }
		public bool ObserveHiddenLine { get { return false; } }
		public string Prompt { get { return "default"; } }
		public Axes ReferenceAxes { get { return null; } }
		public Point ReferencePoint { get { return new Point( 0, 0, 0 ); } }
		public double SnapRadius { get { return 5; } }
		public HoverFeedback HoverFeedback { get { return default( HoverFeedback ); } }
		public bool StandardDoubleClick { get { return true; } }
		public Point? TraceFrom { get { return null; } }
		public Tracing Tracing { get { return Tracing.Off; } }
	}

	public class Commands
	{
		[Fact]
		public void StepSettingsOverrideTheCommandsAndUnsetOnesFallBackToTheDefaults()
		{
			Command command = new Command();
			CommandStep step = new CommandStep();
			command.CurrentStep = step;
			command.Prompt = "command";
			command.Cursor = Cursors.Hand;
			step.Prompt = "step";
			// The step sets Prompt and HitGeometry, the command Prompt and Cursor; GetSettings
			// takes the step's value first, then the command's, then the defaults'.
			step.HitGeometry = HitGeometry.Position;

			ICommandSettings s = command.GetSettings( new Defaults() );
			Assert.Equal( "step", s.Prompt );
			Assert.Equal( HitGeometry.Position, s.HitGeometry );
			// The step leaves Cursor unset, so the command's Hand wins over the defaults' Cross.
			Assert.Equal( Cursors.Hand, s.Cursor );
			Assert.Equal( SnapEditable.Modifiable, s.HitOnlyEditable );
			Assert.Equal( 5, s.SnapRadius );

			// A fresh step sets nothing: Prompt falls back to the command's "command", HitGeometry
			// past the command to the defaults' Obj.
			command.CurrentStep = new CommandStep();
			s = command.GetSettings( new Defaults() );
			Assert.Equal( "command", s.Prompt );
			Assert.Equal( HitGeometry.Obj, s.HitGeometry );
		}

		[Fact]
		public void EscapeFinishesAStartedCommandOnce()
		{
			Command command = new Command();
			SnapHandler step = new CommandStep();
			command.CurrentStep = (CommandStep)step;
			int finished = 0, stepKeys = 0;
			command.Finished += delegate { finished++; };
			step.KeyDown += delegate { stepKeys++; };

			// Before OnStarted the command is not running, so this Escape does not finish it.
			command.OnKeyDown( new KeyEventArgs( Keys.Escape ) );
			Assert.Equal( 0, finished );
			((ICommand)command).OnStarted( new OverlaySet() );
			command.OnKeyDown( new KeyEventArgs( Keys.Escape ) );
			command.OnKeyDown( new KeyEventArgs( Keys.Escape ) );
			Assert.Equal( 1, finished );
			// The step hears all three Escape presses, whether or not the command finished on
			// them.
			Assert.Equal( 3, stepKeys );
		}

		[Fact]
		public void ScrollBarReportsTheThumbInDrawingUnitsAndTakesTheHandlersThumb()
		{
			using( Form form = new Form() )
			{
				HorizontalScrollBar bar = new HorizontalScrollBar();
				bar.Width = 200;
				form.Controls.Add( bar );
				bar.First = 0;
				bar.Last = 1000;
				// The thumb spans 250 to 500 of the 0 to 1000 range, a length of 250.
				bar.ValueFirst = 250;
				bar.ValueLast = 500;
				ScrollBar inner = (ScrollBar)bar.Controls[0];
				double low = double.NaN, high = double.NaN;
				bar.Scroll += delegate( object sender, ScrollDoubleBar.ScrollEventArgs e )
				{
					low = e.NewValueLow;
					high = e.NewValueHigh;
					// Values written back into the event become the bar's new thumb, as the last
					// two asserts check.
					e.NewValueLow = 100;
					e.NewValueHigh = 350;
				};
				// OnScroll is protected, so reflection raises a ThumbTrack to position 0 on the
				// inner bar, as a drag there would.
				typeof( ScrollBar ).GetMethod( "OnScroll", BindingFlags.NonPublic | BindingFlags.Instance )
					.Invoke( inner, new object[] { new ScrollEventArgs( ScrollEventType.ThumbTrack, 0 ) } );
				Assert.Equal( 0, low );
				// Dragging to 0 keeps the thumb's length of 250, so the handler first saw 0 to
				// 250.
				Assert.Equal( 250, high );
				Assert.Equal( 100, bar.ValueFirst );
				Assert.Equal( 350, bar.ValueLast );
			}
		}
	}
}
