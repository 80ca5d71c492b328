/*
 * Lets the user pan a Viewer by dragging with one chosen mouse button, middle by default. A press
 * with that button records the drawing point under the cursor, captures the mouse and opens a
 * Gesture, and only then subscribes to move and release events. Each move recenters the view so
 * that recorded point stays under the cursor and pushes it through SetView. Release restores the
 * cursor, unsubscribes and completes the gesture with the final view.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Dravarel.Adk;


namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// An interactor that captures press/drag events for a given viewer to be interpreted
	/// as a pan or zoom.
	/// </summary>
	[DefaultProperty("Viewer")]

	public class MousePressSlide : Component
	{
		/// <summary>
		/// Constructs an interactor
		/// </summary>

		public MousePressSlide()
		{
			// Middle button by default, matching the DefaultValue on Button.
			button = MouseButtons.Middle;
		}
	
	
		//
		// ============ attribute accessors ============
		//
		/// <summary>
		/// The Viewer for which to process mouse events
		/// </summary>

		[Description("Defines the Viewer for which to process mouse wheel events")]
		[Category("Mouse")]
		[DefaultValue(null)]

		public Viewer Viewer {
			get { return victim; }
			// The old viewer is unhooked before the new one is hooked, and the equality check
			// keeps a repeated assignment from subscribing twice.
			set {
				if (victim != value) {
					if (victim != null) {
						victim.MouseDown -= new MouseEventHandler(victim_MouseDown);
					}
					victim = value;
					if (victim != null) {
						victim.MouseDown += new MouseEventHandler(victim_MouseDown);
					}
				}
			}
		}


		/// <summary>
		/// The mouse button that invokes this interactor
		/// </summary>

		[Description("The mouse button to use for panning")]
		[Category("Mouse")]
		[DefaultValue(MouseButtons.Middle)]

		public MouseButtons Button {
			get { return button; }
			set { button = value; }
		}


		//
		// ============ listening for events ============
		//

		private void victim_MouseDown(object sender, MouseEventArgs e)
		{
			// Presses with other buttons are ignored; the move and release handlers are attached
			// only here, so there is no tracking without a press.
			if (e.Button == button) {
				// This drawing point stays fixed for the whole drag, and every adjustView measures
				// against it.
				hookModel = victim.AdjustToDrawing(e.X, e.Y);
				lastMouse = new System.Drawing.Point(e.X, e.Y);
				victim.Select();
				// Capture keeps move and release events arriving even when the pointer leaves the
				// control.
				victim.Capture = true;
				victim.MouseUp += new MouseEventHandler(victim_MouseUp);
				victim.MouseMove += new MouseEventHandler(victim_MouseMove);
				savedCursor = victim.Cursor;
				victim.Cursor = Cursors.SizeAll;
				action = victim.CreateGesture();
			}
		}


		private void victim_MouseUp(object sender, MouseEventArgs e)
		{
			// The move handler is removed on release, so later movement no longer pans.
			victim.Capture = false;
			victim.MouseUp -= new MouseEventHandler(victim_MouseUp);
			victim.MouseMove -= new MouseEventHandler(victim_MouseMove);
			victim.Cursor = (savedCursor != null) ? savedCursor : Cursors.Default;
			savedCursor = null;

			// The gesture is used only if it still belongs to the current viewer, since Viewer may
			// be reassigned during a drag.
			if (action != null && action.Viewer == victim) {
				action.Complete(adjustView(e));
			}
			action = null;
		}


		private void victim_MouseMove(object sender, MouseEventArgs e)
		{
			// Repeated events at the same pixel are skipped, so no redundant views are sent.
			if (e.X != lastMouse.X || e.Y != lastMouse.Y) {
				if (action != null && action.Viewer == victim) {
					action.SetView(adjustView(e));
				}
				lastMouse = new System.Drawing.Point(e.X, e.Y);
			}
		}


		/// <summary>
		/// Measures how far the hooked point has drifted from the cursor in the view plane and
		/// moves the center back by that amount. For example, if the hook is (10,5) and the cursor
		/// now maps to (12,5), the difference is (2,0), and the center moves by (-2,0) so (10,5)
		/// returns under the cursor.
		/// </summary>
		private Dravarel.Adk.View adjustView(MouseEventArgs e)
		{
			Dravarel.Adk.Point now = victim.AdjustToDrawing(e.X, e.Y);
			Dravarel.Adk.View view = victim.View;
			Dravarel.Adk.Vector diffModel = view.ToViewPlane(now) - view.ToViewPlane(hookModel);
			view.Center -= diffModel;
			return view;
		}


		//
		// ============ disposable ============
		//

		protected override void Dispose(bool disposing)
		{
			// Disposing abandons a drag in progress by disposing its gesture.
			if (disposing) {
				if (action != null) {
					action.Dispose();
				}
				if (victim != null) {
					victim.MouseDown -= new MouseEventHandler(victim_MouseDown);
				}
				action = null;
				victim = null;
				savedCursor = null;
			}
		}

		Viewer victim;
		MouseButtons button;
		/// <summary>
		/// Drag state, meaningful only between a matching press and release.
		/// </summary>
		[NonSerialized] Gesture action;
		[NonSerialized] Dravarel.Adk.Point hookModel;
		[NonSerialized] System.Drawing.Point lastMouse;
		[NonSerialized] Cursor savedCursor;
	}
}
