/*
 * A two-step interactive command that zooms a viewer onto a rectangle picked with two snapped
 * points. The first step records one corner and draws crosshairs through the hovered point. The
 * second step previews the rectangle as an overlay outline, and on a left-button or button-less
 * snap it builds the new view with LollipopView and applies it. Assigning Viewer subscribes to
 * that viewer's WindowChanged event, which ends the command, and derives reference axes from its
 * view.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using Dravarel.Adk;

namespace Dravarel.Adk.UI.Controls
{
    [Description("Implements the Zoom Rectangle (lollipop) command.")]
    [DefaultProperty("Viewer")]
    public class ZoomRectangle : Command, ICommand, ISnapHandler, INotifyPropertyChanged {

        [Description("Initializes a new instance of the ZoomRectangle class with the specified container.")]
        public ZoomRectangle(System.ComponentModel.IContainer container) {
            container.Add(this);
            InitializeComponent();
		}
        [Description("Initializes a new instance of the ZoomRectangle class.")]
        public ZoomRectangle() {
			InitializeComponent();
		}

        [Description("Clean up any resources being used.")]
        protected override void Dispose(bool disposing) {
            if (disposing) {
				if (components != null) {
					components.Dispose();
				}
				// Going through the Viewer setter rather than the field also unsubscribes from
				// WindowChanged.
				Viewer = null;
			}

			base.Dispose(disposing);
		}

        #region Component Designer generated code

		private void InitializeComponent() {
			//	Required for Windows.Forms Class Composition Designer support.
			components = new System.ComponentModel.Container();

			this.commandStep1 = new CommandStep(components);
			this.commandStep2 = new CommandStep(components);

			this.commandStep1.Cursor = Cursors.SizeAll;
			this.commandStep1.Prompt = "First view corner to zoom in on";
			this.commandStep1.Snap += new SnapEventHandler(this.commandStep1_Snap);
			this.commandStep1.Hover += new SnapEventHandler(this.commandStep1_HoverSnap);
			this.commandStep1.HoverSnap += new SnapEventHandler(this.commandStep1_HoverSnap);

			this.commandStep2.Cursor = Cursors.SizeNWSE;
			this.commandStep2.Snap += new SnapEventHandler(this.commandStep2_Snap);
			this.commandStep2.Pause += new System.EventHandler(this.commandStep2_Pause);
			this.commandStep2.Hover += new SnapEventHandler(this.commandStep2_HoverSnap);
			this.commandStep2.HoverSnap += new SnapEventHandler(this.commandStep2_HoverSnap);

			this.CurrentStep = commandStep1;
		}
		
		#endregion

        [Description("Calculate a new View based on an existsing View and two points in model space.")]
        public static View LollipopView(View v, Point p1, Point p2) {
            // The passed view is changed in place and returned. Width and Height are then made
            // non-negative, because the second point can lie on either side of the first.
            v.SetTopLeft(v.ToViewPlane(p1));
            v.SetBottomRight(v.ToViewPlane(p2));
            v.Width = Math.Abs(v.Width);
            v.Height = Math.Abs(v.Height);
            return v;
        }

        [Description("The Viewer to which this command should apply.")]
        [Category("Action")]
        public IViewer Viewer {
            get {
                return this.viewer;
            }
            set {
                if (viewer != null) {
                    viewer.WindowChanged -= new EventHandler(viewer_WindowChanged);
                }
                viewer = value;
                if (viewer != null) {
                    viewer.WindowChanged += new EventHandler(viewer_WindowChanged);
                    View v = viewer.View;
                    // Perspective views take the unit points at the view distance, and other views
                    // take them at depth zero. The resulting axes start at o and step one view
                    // unit right, up and deeper, expressed in model space.
                    double d = v.IsPerspective ? v.Distance : 0;
                    Point o = v.ToModel(new Point(0, 0, d));
                    Point x = v.ToModel(new Point(1, 0, d));
                    Point y = v.ToModel(new Point(0, 1, d));
                    Point z = v.ToModel(new Point(0, 0, d + 1));
                    ReferenceAxes = new Axes(o, 1, x - o, y - o, z - o);
                }
            }
        }

        private IViewer viewer;

        private CommandStep commandStep1;
        private CommandStep commandStep2;

		private System.ComponentModel.IContainer components;

        /// <summary>
        /// The first corner, set by step 1 and read by both of step 2's handlers.
        /// </summary>
        [NonSerialized]
        private Point lollipoint;

        private void commandStep1_Snap(object sender, SnapEventArgs e) {
            // Snaps with any other button are ignored, so the step stays active.
            if (e.MouseButtons == MouseButtons.Left || e.MouseButtons == MouseButtons.None) {
                lollipoint = e.Hit.Position;
                CurrentStep = commandStep2;
            }
        }

        private void commandStep2_Snap(object sender, SnapEventArgs e) {
            if (e.MouseButtons == MouseButtons.Left || e.MouseButtons == MouseButtons.None) {
                // If the viewer was already detached, the view is left unchanged but the command
                // still finishes.
                if (viewer != null) {
                    View v = LollipopView(Viewer.View, lollipoint, e.Hit.Position);
                    Viewer.SetView(v);
                    Viewer = null;
                }
                Finish();
                CurrentStep = null;
            }
        }

        private void commandStep2_HoverSnap(object sender, SnapEventArgs e) {
            View v = LollipopView(Viewer.View, lollipoint, e.Hit.Position);
            Point tl = v.ToModel(v.TopLeft);
            Point tr = v.ToModel(v.TopRight);
            Point br = v.ToModel(v.BottomRight);
            Point bl = v.ToModel(v.BottomLeft);
            // Five vertices trace the rectangle and close back at the top-left. Each of the first
            // four vertices is followed by four zeros, and the last has only its coordinates.
            Polyline p = new Polyline(new double[] {
                tl.X, tl.Y, tl.Z, 0, 0, 0, 0,
                tr.X, tr.Y, tr.Z, 0, 0, 0, 0,
                br.X, br.Y, br.Z, 0, 0, 0, 0,
                bl.X, bl.Y, bl.Z, 0, 0, 0, 0,
                tl.X, tl.Y, tl.Z });

            // A wide translucent white stroke under a thin black one keeps the outline visible on
            // both light and dark content.
            using (Pen white = new Pen(Color.FromArgb(128, Color.White), 3)) {
                e.OverlaySet.Draw(p, white);
                e.OverlaySet.Draw(p, Pens.Black);
            }
        }

        /// <summary>
        /// Clears the active step and detaches the viewer before the base handling runs.
        /// </summary>
        protected override void OnFinished() {
            CurrentStep = null;
            this.Viewer = null;
            base.OnFinished();
        }

        private void viewer_WindowChanged(object sender, EventArgs e) {
            //	End this command if/when the viewer changes.
            this.Finish();
        }

        private void commandStep2_Pause(object sender, EventArgs e) {
        }

        private void commandStep1_HoverSnap(object sender, SnapEventArgs e) {
            using (Pen white = new Pen(Color.FromArgb(128, Color.White), 3)) {
                foreach (Overlay o in e.OverlaySet) {
                    // The hover position is converted to each overlay's display coordinates, so
                    // the crosshair spans that overlay's full viewport width and height.
                    Point p = o.ToDisplay(e.Hit.Position);
                    SizeF s = o.Viewport.Size;
                    o.Graphics.DrawLine(white, 0, (float)p.Y, s.Width, (float)p.Y);
                    o.Graphics.DrawLine(white, (float)p.X, 0, (float)p.X, s.Height);
                    o.Graphics.DrawLine(Pens.Black, 0, (float)p.Y, s.Width, (float)p.Y);
                    o.Graphics.DrawLine(Pens.Black, (float)p.X, 0, (float)p.X, s.Height);
                }
            }
        }

    }
}
