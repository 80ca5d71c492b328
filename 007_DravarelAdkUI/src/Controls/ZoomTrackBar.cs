/*
 * Ties a TrackBar to a viewer's zoom in both directions. Viewer changes move the thumb and redraw
 * the selection band, the thermometer, from zoom fractions the viewer implementation computes.
 * Scroll notifications that come back to the control turn thumb drags into a Gesture: transient
 * views during tracking, and a completed view at the end. View changes caused by this bar's own
 * transient gesture are ignored, so the thumb does not fight the drag. The bar is enabled only
 * while the viewer has a Window.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Dravarel.Adk;
using Dravarel.AdkImp;


namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// A TrackBar control specialized for use with a Viewer.
	/// </summary>

	[Description("A TrackBar control specialized for use with a Viewer")]
	[DefaultProperty("Viewer")]

	public class ZoomTrackBar : TrackBar
	{
		public ZoomTrackBar()
		{
		}


		//
		// ================= annotated properties =================
		//
		/// <summary>
		/// Gets or sets the Viewer for this scale trackbar.
		/// </summary>

		[Description("Gets or sets the Viewer for this scale trackbar")]
		[Category("Behavior")]
		[DefaultValue(null)]

		public IViewer Viewer {
			get { return victim; }
			// Swaps both event subscriptions, then resyncs the thumb and enabled state for the new
			// viewer.
			set {
				if (victim != value) {
					if (victim != null) {
						victim.ViewChanged -= new ViewChangedEventHandler(victimViewChanged);
						victim.WindowChanged -= new EventHandler(victim_WindowChanged);
					}
					victim = value;
					if (victim != null) {
						victim.ViewChanged += new ViewChangedEventHandler(victimViewChanged);
						victim.WindowChanged += new EventHandler(victim_WindowChanged);
					}
					setThumbAndThermometer();
					Enabled = (victim != null && victim.Window != null);
				}
			}
		}


		protected override CreateParams CreateParams
		{
			get
			{
				CreateParams cp = base.CreateParams;
				// This style lets the control draw the selection range that setThumbAndThermometer
				// fills.
				cp.Style = cp.Style | TBS_ENABLESELRANGE;
				return cp;
			}
		}

		protected override System.Drawing.Size DefaultSize
		{
			get
			{
				// Tall and narrow, suited to the vertical layout.
				return new Size(24, 128);
			}
		}

		
		protected override void Dispose(bool disposing)
		{
			// Unhooks from the viewer so it does not call back into a disposed control.
			if (disposing) {
				if (victim != null) {
					victim.ViewChanged -= new ViewChangedEventHandler(victimViewChanged);
					victim.WindowChanged -= new EventHandler(victim_WindowChanged);
				}
				victim = null;
			}
			base.Dispose(disposing);
		}
		
		
		protected override void OnLayout(System.Windows.Forms.LayoutEventArgs levent)
		{
			base.OnLayout(levent);
			// The channel rectangle depends on the control's size, so the range and thumb are
			// recomputed after layout.
			setThumbAndThermometer();
		}
		
		
		protected override void WndProc(ref System.Windows.Forms.Message m)
		{
			switch (m.Msg) {
				// WinForms reflects scroll notifications from the parent back to the trackbar with
				// this offset.
				case 0x2000 + WM_VSCROLL:
				case 0x2000 + WM_HSCROLL:
					// only listen to messages that belong to this control
					if (m.LParam == this.Handle) {		// use 'this' because we're inside it
						// The low word of wParam is the scroll request and the high word is the
						// thumb position; the uint cast makes the shift fill with zeros.
						OnScrollMessage(m.WParam.ToInt32() & 0xFFFF, (int) ((uint) m.WParam.ToInt32() >> 16));
					}
					break;
			}
			base.WndProc(ref m);
		}
		
		
		private void victimViewChanged(object sender, ViewChangedEventArgs e)
		{
			// Resyncs on permanent changes and on changes that come from another gesture or from
			// none; only this bar's own transient updates are skipped.
			if (e.Permanent || (e.Gesture != gestureInProgress) || (e.Gesture == null)) {
				setThumbAndThermometer();
			}
		}


		private void victim_WindowChanged(object sender, EventArgs e)
		{
			Enabled = (victim != null && victim.Window != null);
		}


		private void setThumbAndThermometer()
		{
			// Used when there is no viewer or window: thumb mid-way and an empty thermometer.
			double zoomPointer = 0.5;
			double curSlide = 0.0;

			if (victim != null && victim.Window != null) {
				Dravarel.AdkImp.ViewerImp.GetZoomPointers(victim.View, victim.Window, ref zoomPointer, ref curSlide);
			}
			// Both fractions are clamped to 0..1 before they are scaled to pixels.
			if (zoomPointer < 0) {
				zoomPointer = 0;
			} else if (zoomPointer > 1) {
				zoomPointer = 1;
			}
			if (curSlide < 0) {
				curSlide = 0;
			} else if (curSlide > 1) {
				curSlide = 1;
			}

			// this is not guaranteed to work, but we'll live with that
			RECT thermometerRect;
			SendMessage(Handle.ToInt32(), TBM_GETCHANNELRECT, 0, out thermometerRect);
			// The range is the channel's longer side in pixels, made even. For a 121-pixel channel
			// it is 120, giving ticks every 30, LargeChange 15 and SmallChange 4.
			int range = Math.Max(thermometerRect.right - thermometerRect.left, thermometerRect.bottom - thermometerRect.top);
			range -= range % 2;

			// let's let the underlying system handle all of the pixel/ratio alignment for us
			this.SetRange(0, range);
			this.TickFrequency = range / 4;
			this.LargeChange = (range + 7) / 8;
			this.SmallChange = (range + 31) / 32;

			if (this.Orientation == Orientation.Vertical) {
				// Vertical maps zoomPointer directly to Value, and the selection runs from
				// range*(1-curSlide) up to range, packed as start in the low word and end in the
				// high word. With range 120 and zoomPointer 0.25, Value is 30.
				this.Value = (int) (range * zoomPointer + 0.5);
				SendMessage(Handle.ToInt32(), TBM_SETSEL, 1, (int) (range * (1 - curSlide) + 0.5) | (range << 16));
			} else {
				// Horizontal inverts the thumb position, and the selection runs from 0 to
				// range*curSlide.
				this.Value = (int) (range * (1 - zoomPointer) + 0.5);
				SendMessage(Handle.ToInt32(), TBM_SETSEL, 1, 0 | ((int) (range * curSlide + 0.5) << 16));
			}
		}


		private void OnScrollMessage(int scrollRequest, int boxPos)
		{
			if (TB_THUMBTRACK == scrollRequest) {
				// we're transient
				double newZoomPointer;
				if (this.Orientation == Orientation.Horizontal) {
					// Inverts the mapping for the orientation, as setThumbAndThermometer does.
					// With Maximum 120, Minimum 0 and position 30, horizontal gives 0.75.
					newZoomPointer = (double) (this.Maximum - boxPos) / (this.Maximum - this.Minimum);
				} else {
					newZoomPointer = (double) (boxPos - this.Minimum) / (this.Maximum - this.Minimum);
				}

				// The first tracking message opens the gesture and records the starting view; each
				// later view is computed from that start, not from the previous step.
				if (gestureInProgress == null) {
					gestureInProgress = victim.CreateGesture();
					startView = victim.View;
				}
				Dravarel.Adk.View view = ViewerImp.TrackZoomPointer(startView, victim.Window, newZoomPointer);
				gestureInProgress.SetView(view);
			} else if (TB_ENDTRACK == scrollRequest || TB_THUMBPOSITION == scrollRequest) {
				// we're permanent
				double newZoomPointer;
				if (this.Orientation == Orientation.Horizontal) {
					// Uses the control's settled Value instead of the message position.
					newZoomPointer = (double) (this.Maximum - this.Value) / (this.Maximum - this.Minimum);
				} else {
					newZoomPointer = (double) (this.Value - this.Minimum) / (this.Maximum - this.Minimum);
				}
				// A click that moves the thumb without tracking still gets a gesture.
				if (gestureInProgress == null) {
					gestureInProgress = victim.CreateGesture();
					startView = victim.View;
				}
				Dravarel.Adk.View view = ViewerImp.TrackZoomPointer(startView, victim.Window, newZoomPointer);
				gestureInProgress.Complete(view);
				// Cleared so the next drag starts from the current view.
				gestureInProgress = null;
			}
		}


		//
		// ============ utilities for fake p/invoke ==============
		//

		private struct RECT
		{
			/// <summary>
			/// Field order follows the Win32 RECT that TBM_GETCHANNELRECT fills.
			/// </summary>
			public int left;
			public int top;
			public int right;
			public int bottom;
		}


		//
		// ============ p/invoke fakery ============
		//

		[DllImport("user32.dll", EntryPoint = "SendMessageA")]
		private static extern int SendMessage(int hwnd,						// handle to destination window
																	int msg,						// message
																	int wParam,					// first message parameter
																	int lParam);				// second message parameter

		/// <summary>
		/// An overload whose lParam is an out RECT that receives the channel rectangle.
		/// </summary>
		[DllImport("user32.dll", EntryPoint = "SendMessageA")]
		private static extern int SendMessage(int hwnd,						// handle to destination window
																	int msg,						// message
																	int wParam,					// first message parameter
																	out RECT lParam);		// second message parameter

		/// <summary>
		/// Win32 trackbar styles, scroll messages, scroll request codes and trackbar messages used
		/// above.
		/// </summary>
		private const int TBS_VERT = 0x0002;
		private const int TBS_NOTICKS = 0x0010;
		private const int TBS_ENABLESELRANGE = 0x0020;
		private const int WM_HSCROLL = 0x0114;
		private const int WM_VSCROLL = 0x0115;
		private const int TB_THUMBPOSITION = 4;
		private const int TB_THUMBTRACK = 5;
		private const int TB_ENDTRACK = 8;
		private const int TBM_SETSEL = 0x040A;
		private const int TBM_GETCHANNELRECT = 0x041A;


		//
		// ============== fields =================
		//
		private IViewer victim;

		/// <summary>
		/// Non-null from the first tracking message until the end of the drag; startView is the
		/// view captured when the drag began.
		/// </summary>
		[NonSerialized] private Gesture gestureInProgress;
		[NonSerialized] private Dravarel.Adk.View startView;
	}
}
