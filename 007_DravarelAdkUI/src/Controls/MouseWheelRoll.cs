using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Dravarel.Adk;


namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// An interactor that captures mouse wheel events for a given viewer to
	/// be interpreted as a zoom.
	/// </summary>

	[DefaultProperty("Viewer")]

	public class MouseWheelRoll : Component
	{
		/// <summary>
		/// Constructs a mouse wheel interactor to be managed by the given
		/// container.
		/// </summary>
		/// <param name="container"></param>

		public MouseWheelRoll(IContainer container)
		{
			// The timer groups a burst of wheel notches into one gesture; it is completed once the
			// wheel has been idle for 500 ms.
			countdown = new Timer(container);
			countdown.Interval = 500;
			countdown.Tick += new EventHandler(countdown_Tick);
		}


		/// <summary>
		/// Constructs a mouse wheel interactor.
		/// </summary>

		public MouseWheelRoll()
		{
			countdown = new Timer();
			countdown.Interval = 500;
			countdown.Tick += new EventHandler(countdown_Tick);
		}


		//
		// ============ attribute accessors ============
		//

		/// <summary>
		/// The Viewer for which to process mouse wheel events
		/// </summary>

		[Description("Defines the Viewer for which to process mouse wheel events")]
		[Category("Mouse")]
		[DefaultValue(null)]

		public Viewer Viewer {
			get { return victim; }
			set {
				if (victim != value) {
					if (victim != null) {
						victim.MouseWheel -= new MouseEventHandler(victim_MouseWheel);
					}
					victim = value;
					if (victim != null) {
						victim.MouseWheel += new MouseEventHandler(victim_MouseWheel);
					}
				}
			}
		}


		//
		// ============ listening for events ============
		//

		private void victim_MouseWheel(object sender, MouseEventArgs e)
		{
			Dravarel.Adk.Point mouseWorld = victim.AdjustToDrawing(e.X, e.Y);

			// One wheel notch is 120 delta units, so one notch with a three-line setting gives 3
			// zoom steps; a negative delta zooms the other way.
			double zoomSteps = (e.Delta * SystemInformation.MouseWheelScrollLines) / 120.0;
			RectangleF viewport = victim.Viewport;
			Dravarel.Adk.Point mousePos = victim.ToDisplay(mouseWorld);

			// Wheel events whose pointer lies outside the viewport are ignored and leave any
			// running gesture as it is.
			if (viewport.Contains((float) mousePos.X, (float) mousePos.Y)) {
				// Stopping and restarting the timer makes each notch push the completion time
				// back.
				countdown.Stop();

				// A gesture made for an earlier viewer is not reused after Viewer changes.
				if (action == null || action.Viewer != victim) {
					action = victim.CreateGesture();
				}

				// these are formulae that we settled into for a nice zoom
				double scale = Math.Exp(-zoomSteps * Math.Log(10.0) / 30.0);

				Dravarel.Adk.View toChange = victim.View;
				Dravarel.Adk.Point actionPoint = toChange.ToViewPlane(mouseWorld);
				
				// Both corners are scaled about the pointer's point on the view plane, so the
				// drawing point under the cursor stays put.
				toChange.SetBottomLeft((toChange.BottomLeft - actionPoint) * scale + actionPoint);
				toChange.SetTopRight((toChange.TopRight - actionPoint) * scale + actionPoint);

				action.SetView(toChange);

				countdown.Start();
			}
		}


		private void countdown_Tick(object sender, EventArgs e)
		{
			countdown.Stop();
			// A gesture left over from a previous viewer is dropped without being completed.
			if (action != null && action.Viewer == victim) {
				action.Complete();
			}
			action = null;
		}


		//
		// ============ disposable ============
		//

		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				if (action != null) {
					action.Dispose();
				}
				if (victim != null) {
					victim.MouseWheel -= new MouseEventHandler(victim_MouseWheel);
				}
				if (countdown != null) {
					countdown.Tick -= new EventHandler(countdown_Tick);
					countdown.Dispose();
				}
				action = null;
				victim = null;
				countdown = null;
			}
		}

		Viewer victim;
		Gesture action;
		Timer countdown;
	}
}
