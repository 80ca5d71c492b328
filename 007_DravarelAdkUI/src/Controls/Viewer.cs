using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using Dravarel.AdkImp;


namespace Dravarel.Adk.UI.Controls
{
	/// <summary>The ADK Viewer control</summary>
	[DesignerCategory("UserControl"), ToolboxBitmap(typeof(UserControl))]
	[Serializable()]
	public class Viewer : ContainerControl, IViewer, IDisplayer, IMessageFilter
	{
		internal ViewerImp graphicsSupport;
		private int m_left;
		private int m_right;
		private int m_top;
		private int m_bottom;
		private OverlayCollection overlays;
		private ICommandProcessor commandProcessor;

		/// <summary>For suppressing recursion in view changed events when laying out children after a view change.</summary>
		[NonSerialized] private uint m_suppressViewChangedEvent;
		[NonSerialized] private bool m_fullRedraw;

		/// <summary>
		/// True while this viewer is registered as an application message filter; it keeps add and
		/// remove in step.
		/// </summary>
		[NonSerialized] private bool m_ouseWithin;
		[NonSerialized] private GestureImp m_gesture;
		/// <summary>
		/// True when m_gesture was created by layout, so repeated layout view changes share one
		/// gesture.
		/// </summary>
		private bool m_layoutGesture;

		private const int WM_KEYDOWN = 0x0100;
		private const int WM_MOUSEWHEEL = 0x020A;
		private const int WM_USER = 0x0400;
	
		/// <summary>
		/// Creates a viewer
		/// </summary>
		public Viewer()
		{
			SetStyle(ControlStyles.Selectable, true);
			SetStyle(ControlStyles.StandardClick | ControlStyles.StandardDoubleClick, false);

			graphicsSupport = new ViewerImp();
			overlays = new OverlayCollection(this);
		}
	
		/// <summary>
		/// Repaint the view
		/// </summary>
		public override void Refresh()
		{
			graphicsSupport.Refresh(Handle);
			foreach( Control c in Controls ) {
				c.Refresh();
			}
			base.Refresh();
		}
	
		/// <summary>
		/// Gets the default size.
		/// </summary>
		/// <value>
		/// The size.
		/// </value>
		protected override Size DefaultSize 
		{
			// The margins are added so the default inner drawing area is 250 by 200 pixels.
			get { return new Size(250+m_left+m_right, 200+m_top+m_bottom); }
		}

		/// <summary>
		/// Dispose of internal resources.
		/// </summary>
		/// <param name="disposing">If true, the class is disposing.</param>
		protected override void Dispose(bool disposing)
		{
			if( disposing ) {
				// a viewer disposed with the pointer over it drops its message filter here
				if( m_ouseWithin ) {
					Application.RemoveMessageFilter(this);
					m_ouseWithin = false;
				}
				if( overlays != null ) overlays.Dispose();
				if( graphicsSupport != null ) graphicsSupport.Dispose();
			}
			// both fields are cleared whether or not disposing is true
			graphicsSupport = null; //set dangling pointer here since dispose called from base
			overlays = null;
			base.Dispose(disposing);
		}
	
		/// <summary>
		/// Event handler for GotFocus.
		/// </summary>
		/// <remarks>
		/// We handle this event to draw any rubber bands, if appropriate.
		/// </remarks>
		protected override void OnGotFocus( EventArgs e )
		{
			base.OnGotFocus(e);
			graphicsSupport.doFocus(Handle, true);
		}
	
		/// <summary>
		/// Event handler for LostFocus.
		/// </summary>
		/// <remarks>
		/// We handle this event to erase any rubber bands, if appropriate.
		/// </remarks>
		protected override void OnLostFocus(EventArgs e)
		{
			base.OnLostFocus(e);
			// a viewer disposed while it has the focus loses it after its support is gone
			if( graphicsSupport != null )
				graphicsSupport.doFocus(Handle, false);
		}
	
		/// <summary>
		/// Handle the OnLayout event.
		/// </summary>
		/// <param name="levent">Indicates changed property.</param>
		/// <remarks>Internal.</remarks>
		protected override void OnLayout(LayoutEventArgs levent)
		{
			// Capture the view before layout so a view change caused by layout can be detected
			// afterwards.
			View originalView = View;

			base.OnLayout(levent);
	
			Rectangle bounds = InnerRectangle;
			graphicsSupport.doLayout(Handle, ref bounds, m_fullRedraw);

			// Do layout business for child controls
			// - note that this is *not* supposed to be easily generalized to handle arbitrary controls
			//   because flexible layout is not our purpose.
			Size size = ClientSize;
			// Edges along each axis: (0, inner start, inner end, client size)
			int[] xaxis = new int[]{ 0, bounds.X, bounds.X+bounds.Width, size.Width };
			// Each axis holds four edges, and a child spans from one edge index to another. With a
			// 100-wide client and bounds X 10, width 80, xaxis is {0, 10, 90, 100}.
			int[] yaxis = new int[]{ 0, bounds.Y, bounds.Y+bounds.Height, size.Height };

			foreach( Control child in Controls ) {
				// Find new bounds according to anchor instructions
				AnchorStyles anchor = child.Anchor;

				uint x0, x1;
				if( (anchor & AnchorStyles.Left) != 0 ) {
					// Left and Right together span the whole axis, 0 to 3; Left alone takes the
					// leading margin, 0 to 1.
					if( (anchor & AnchorStyles.Right) != 0 ) { x0 = 0; x1 = 3; }
					else { x0 = 0; x1 = 1; }
				}
				else {
					// Right alone takes the trailing margin, 2 to 3; with neither anchor the child
					// fills the inner span, 1 to 2.
					if( (anchor & AnchorStyles.Right) != 0 ) { x0 = 2; x1 = 3; }
					else { x0 = 1; x1 = 2; }
				}

				uint y0, y1;
				if( (anchor & AnchorStyles.Top) != 0 ) {
					if( (anchor & AnchorStyles.Bottom) != 0 ) { y0 = 0; y1 = 3; }
					else { y0 = 0; y1 = 1; }
				}
				else {
					if( (anchor & AnchorStyles.Bottom) != 0 ) { y0 = 2; y1 = 3; }
					else { y0 = 1; y1 = 2; }
				}

				System.Drawing.Point location = new System.Drawing.Point(xaxis[x0], yaxis[y0]);
				Size newsize = new Size(xaxis[x1] - xaxis[x0], yaxis[y1] - yaxis[y0]);

				// Minimize repaint totals
				child.SuspendLayout();
				child.Location = location;
				child.Size = newsize;
				// A child is shown only when it has area and lies at least partly in a margin on
				// some axis; a child covering only the inner drawing area is hidden.
				child.Visible = ( 0 < newsize.Height && 0 < newsize.Width && (2 <= x0 || x1 <= 1 || 2 <= y0 || y1 <= 1) );
				child.ResumeLayout();
			}

			Invalidate();

			// PutView raises this counter, so layout it runs does not raise ViewChanged a second
			// time.
			if( 0 == m_suppressViewChangedEvent ) {
				// See if change was the result of layout...
				View newView = View;
				if( originalView != newView ) {
					// Make sure our new Gesture will not cause our Window's
					// ViewHistory elements to be discarded, if our Gesture
					// was created under us during layout.  First complete
					// existing gesture without adding any history element.
					if( !m_layoutGesture ) {
						if( m_gesture != null ) {
							// The old gesture is closed against the view before layout, so no
							// history entry records the layout's change.
							m_gesture.CompleteWithoutPut(originalView);
						}
						m_gesture = new GestureImp(this);
						m_layoutGesture = true;
					}
					// Layout changes are reported as not permanent, so overlays are not
					// invalidated here.
					OnViewChanged(new ViewChangedEventArgs(m_gesture, newView, false));
				}
			}
		}
	
		/// <summary>
		/// Handle a mouse-down event.
		/// </summary>
		/// <param name="e">The event arguments.</param>
		/// <remarks>
		/// We handle this event to establish focus on our control.
		/// </remarks>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			// Clearing ActiveControl keeps a mouse click from moving focus to a child control.
			ActiveControl = null; // Don't set focus to our child controls
			Select(); // Set focus to us (actually this should not be necessary since we got the Focus event)
		}

		/// <summary>
		/// Handle a mouse-move event.
		/// </summary>
		/// <param name="e">The event arguments.</param>
		/// <remarks>
		/// We handle this event to do tracking in the control.
		/// </remarks>
		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			graphicsSupport.doMouseMove(Handle, e);
		}

		/// <summary>
		/// Handles and internalizes notification of a pointer leaving the control.
		/// </summary>
		/// <param name="e">Any event arguments (not used).</param>
		protected override void OnMouseLeave(EventArgs e)
		{
			base.OnMouseLeave(e);
			graphicsSupport.doMouseLeave(Handle);
		}

		/// <summary>
		/// Paint the background and let the trampoline handle it.
		/// </summary>
		/// <param name="pe">The event arguments.</param>
		protected override void OnPaint(PaintEventArgs pe)
		{
			base.OnPaint(pe);
			graphicsSupport.doPaint(this, pe.Graphics, DesignMode);
		}

		/// <summary>
		/// Called when windows messages are sent to the viewer
		/// </summary>
		/// <param name="m">The window message.</param>
		protected override void WndProc(ref Message m)
		{
			// WM_USER+1 is handled as the pointer leaving: the message filter is dropped and Pause
			// is raised.
			if( WM_USER + 1 == m.Msg ) {
				if( m_ouseWithin ) {
					Application.RemoveMessageFilter(this);
					m_ouseWithin = false;
				}
				OnPause(EventArgs.Empty);
			}
			else if( WM_USER + 2 == m.Msg ) {
				// WM_USER+2 is handled as hover: the filter is added once, then Hover is raised
				// with the point packed in LParam and the buttons in WParam.
				if( !m_ouseWithin ) {
					m_ouseWithin = true;
					Application.AddMessageFilter(this);
				}
				System.Drawing.Point location = new System.Drawing.Point(m.LParam.ToInt32());
				OnHover(new MouseEventArgs((MouseButtons)m.WParam.ToInt32(), 0, location.X, location.Y, 0));
			}
			else {
				base.WndProc(ref m);
			}
		}

		/// <summary>The MicroGDS window to be displayed.</summary>
		/// <value>
		/// Model Window
		/// </value>
		[DefaultValue(null), Category("Data")]
		[Description("The MicroGDS window to be displayed")]
		public Window Window
		{
			get { return graphicsSupport.Window; }
			set {
				// The window swap runs inside a gesture so the resulting view change is reported
				// once, when it completes.
				Gesture gesture = CreateGesture();
				// Redraw view so the color map of the new Window takes effect
				gesture.ForceRedraw = true;

				// Layout must follow SetWindow because the new window can change the view and
				// child positions.
				graphicsSupport.SetWindow(Handle, value);
				PerformLayout();
				OnWindowChanged(EventArgs.Empty);
				gesture.Complete();
			}
		}

		/// <summary>
		/// Gets or sets display settings 
		/// </summary>
		[Category("Appearance")]
		[Description("The display settings such as raster optimizations.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public DisplaySettings Settings
		{
			get { return graphicsSupport.Settings; }
			set { graphicsSupport.Settings = value; }
		}

		/// <summary>
		/// Returns the current model space view
		/// </summary>
		/// <value>
		/// A model space view
		/// </value>
		[Category("Data")]
		[Description("The current View applied to the drawing window.")]
		public View View
		{
			get { return graphicsSupport.GetView(Handle); }
		}

		/// <summary>
		/// Converts a point in model space to a display space coordinate.
		/// </summary>
		/// <param name="modelPoint">A point in model space.</param>
		/// <returns>A display space coordinate.</returns>
		public Point ToDisplay(Point modelPoint) {
			return graphicsSupport.ModelToDisplay(Handle, ref modelPoint);
		}

		/// <summary>
		/// Converts a point in display space to a model space coordinate.
		/// </summary>
		/// <param name="displayPoint">A point in display space.</param>
		/// <returns>A model space coordinate.</returns>
		public Point ToModel(Point displayPoint) {
			return graphicsSupport.DisplayToModel(Handle, ref displayPoint);
		}

		/// <summary>The viewport of the viewer.</summary>
		[Category("Layout")]
		[Description("A rectangle in the space of some arbitrary window within which the View may be considered to be drawn.")]
		public RectangleF Viewport
		{
			get { return graphicsSupport.Viewport(Handle); }
		}

		/// <summary>
		/// ViewChanged event.
		/// </summary>
		/// <remarks>Occurs when the viewers View changes.</remarks>
		[Category("Behavior")]
		[Description("The contents of the current View have changed")]
		public event ViewChangedEventHandler ViewChanged;

		/// <summary>
		/// Window changed event.
		/// </summary>
		/// <remarks>Occurs when the viewers Window is changed.</remarks>
		[Category("Behavior")]
		[Description("The Window property has been set to a new value")]
		public event EventHandler WindowChanged;

		/// <summary>Creates a gesture specific to this viewer.</summary>
		/// <returns>The gesture.</returns>
		public Gesture CreateGesture() {
			// Only one gesture is live per viewer; disposing the old one completes it before it is
			// replaced.
			if( m_gesture != null ) { m_gesture.Dispose(); }
			m_gesture = new GestureImp(this);
			m_layoutGesture = false;
			return m_gesture;
		}

		/// <summary>Sets the viewer to the given View as an undoable gesture.</summary>
		/// <param name="view">The View to which to set the viewer.</param>
		[Category("Action")]
		[Description("Changes the Viewer's View")]
		public void SetView(View view) {
			Gesture gesture = CreateGesture();
			gesture.ForceRedraw = true;
			gesture.Complete(view);
		}

		/// <summary>Gets the viewer overlays collection.</summary>
		/// <value>The overlays.</value>
		[Category("Appearance")]
		[Description("The collection of Overlay objects attached to this viewer")]
		public ViewerOverlayCollection Overlays
		{
			get { return overlays; }
		}

		/// <summary>
		/// Gets the extra data for the topmost overlay that has its attach point at the mouse location, or null if no
		/// such overlay exists.
		/// </summary>
		/// <value>the Selection.</value>
		public Selection ExtraData {
			get { return graphicsSupport.GetExtraData(Handle); }
		}

		/// <summary>
		/// Gets the extra presentation for the topmost overlay that has its attach point at the mouse location, or null
		/// if no such overlay exists.
		/// </summary>
		/// <value>The  Presentation.</value>
		public Presentation ExtraDataPresentation {
			get { return graphicsSupport.GetExtraDataPresentation(Handle); }
		}

		/// <summary>
		/// The CommandProcessor in which to run Command objects.
		/// </summary>
		/// <value>The command processor.</value>
		[Category("Behavior")]
		[DefaultValue(null)]
		[Description("The CommandProcessor which manages any current command for this control")]
		public ICommandProcessor CommandProcessor {
			get { return commandProcessor; }
			set {
				if( value != commandProcessor ) {
					// Unregister from the old processor before registering with the new one so the
					// viewer is listed in at most one.
					if( commandProcessor != null ) { commandProcessor.Viewers.Remove(this); }
					commandProcessor = value;
					if( commandProcessor != null ) { commandProcessor.Viewers.Add(this); }
				}
			}
		}

		/// <summary>Gets or sets the minimum space to the left of the graphics inner window.</summary>
		/// <remarks>May be used by control users to prevent modification of layout constraints imparted by pixel values.</remarks>
		/// <value>The minimum left value.</value>
		[Category("Layout")]
		[Description("The minimum size of the space at the left of the graphics inner window")]
		[DefaultValue(0)]
		public int MinimumLeft {
			get { return m_left; }
			set {
				if( value != m_left ) {
					m_left = value;
					PerformLayout();
				}
			}
		}

		/// <summary>Gets or sets the minimum space to the right of the graphics inner window.</summary>
		/// <remarks>May be used by control users to prevent modification of layout constraints imparted by pixel values.</remarks>
		/// <value>The minimum right value.</value>
		[Category("Layout")]
		[Description("The minimum size of the space at the right of the graphics inner window")]
		[DefaultValue(0)]
		public int MinimumRight {
			get { return m_right; }
			set {
				if( value != m_right ) {
					m_right = value;
					PerformLayout();
				}
			}
		}

		/// <summary>Gets or sets the minimum space to the top of the graphics inner window.</summary>
		/// <remarks>May be used by control users to prevent modification of layout constraints imparted by pixel values.</remarks>
		/// <value>The minimum top value.</value>
		[Category("Layout")]
		[Description("The minimum size of the space at the top of the graphics inner window")]
		[DefaultValue(0)]
		public int MinimumTop {
			get { return m_top; }
			set {
				if( value != m_top ) {
					m_top = value;
					PerformLayout();
				}
			}
		}

		/// <summary>Gets or sets the minimum space to the bottom of the graphics inner window.</summary>
		/// <remarks>May be used by control users to prevent modification of layout constraints imparted by pixel values.</remarks>
		/// <value>The minimum bottom value.</value>
		[Category("Layout")]
		[Description("The minimum size of the space at the bottom of the graphics inner window")]
		[DefaultValue(0)]
		public int MinimumBottom {
			get { return m_bottom; }
			set {
				if( value != m_bottom ) {
					m_bottom = value;
					PerformLayout();
				}
			}
		}

		/// <summary>The area within which the graphics is/will be drawn.</summary>
		/// <value>
		/// The drawing area rectangle
		/// </value>
		[Category("Layout")]
		[Description("The space left after removing the decoration margins.")]
		public Rectangle InnerRectangle
		{
			get {
				Size size = ClientSize;
				Size marginSize = SystemInformation.Border3DSize;

				// Calculate in X
				int left = this.m_left;
				int width = size.Width - this.m_left - this.m_right;
				// The inner area is never narrower than two 3D borders plus 16 pixels. If margins
				// leave less, it is centered in the space between them, so left can be negative.
				// With a client 40 wide, no margins and 2-pixel borders, width becomes 20 and left
				// 10.
				if( width < 2 * marginSize.Width + 16 ) {
					width = 2 * marginSize.Width + 16;
					left = (size.Width + this.m_left - this.m_right - width) / 2;
				}

				// Calculate in Y
				int top = this.m_top;
				int height = size.Height - this.m_top - this.m_bottom;
				// Same rule vertically: height is at least two borders plus 16, centered between
				// the margins when space is short.
				if( height < 2 * marginSize.Height + 16 ) {
					height = 2 * marginSize.Height + 16;
					top = (size.Height + this.m_top - this.m_bottom - height) / 2;
				}

				return new Rectangle(left, top, width, height);
			}
		}

		/// <summary>
		/// Adjusts the given display space coordinate in the current View to the drawing.
		/// </summary>
		/// <returns>Changed coordinates.</returns>
		public Point AdjustToDrawing(Int32 x, Int32 y)
		{
			return graphicsSupport.parentMouseDown(Handle, x, y);
		}

		/// <summary>
		/// This function is called by GestureImp.SetView when completing.
		/// </summary>
		/// <param name="e">Event arguments: All are pretty much available here.</param>
		protected internal virtual void OnViewChanged(ViewChangedEventArgs e)
		{
			// Only permanent changes invalidate overlays; changes during a gesture leave them
			// alone.
			if( e.Permanent ) {
				foreach( Overlay ov in overlays ) { ov.Invalidate(); }
			}
			if( ViewChanged != null ) { ViewChanged(this, e); }
		}

		/// <summary>
		/// This function is called by the Window's property setter when completing.
		/// </summary>
		/// <param name="e">Event arguments: All are pretty much available here.</param>
		protected virtual void OnWindowChanged(EventArgs e)
		{
			foreach( Overlay ov in overlays ) { ov.Invalidate(); }
			if( WindowChanged != null ) { WindowChanged(this, e); }
		}

		/// <summary>
		/// Hover event.
		/// </summary>
		/// <remarks>Occurs when mouse moves in the Viewer's client area.</remarks>
		[Category("Mouse")]
		[Description("Raised when the mouse moves in the drawing area of this viewer.")]
		public event MouseEventHandler Hover;

		/// <summary>
		/// Raises the Hover event.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		[Description("Raises the Hover event.")]
		protected virtual void OnHover(MouseEventArgs e)
		{
			if (Hover != null) { Hover(this, e); }
		}

		/// <summary>
		/// Pause event.
		/// </summary>
		/// <remarks>Occurs when mouse leaves the Viewer's client area.</remarks>
		[Category("Mouse")]
		[Description("Raised when the mouse leaves the drawing area of this viewer.")]
		public event EventHandler Pause;

		/// <summary>
		/// Raises the Pause event
		/// </summary>
		/// <param name="e"><see cref="EventArgs"/></param>
		[Description("Raises the Pause event")]
		protected virtual void OnPause(EventArgs e)
		{
			if( Pause != null ) { Pause(this, e); }
		}

		/// <summary>Gets the viewer's current Gesture</summary>
		/// <value>The gesture.</value>
		[Category("Behavior")]
		[Description("This Viewer's current Gesture.")]
		public Gesture Gesture { get { return m_gesture; } }

		/// <summary>
		/// Called when a gesture ends so a later CreateGesture has nothing left to dispose.
		/// </summary>
		internal void ClearGesture() {
			m_gesture = null;
			m_layoutGesture = false;
		}

		internal bool PutView(View view, bool fullRedraw) {
			// PutView returns whether the view actually changed, and callers use that to decide
			// whether to raise ViewChanged.
			bool viewChanged = view != View;
			if( viewChanged ) {
				bool savedFullRedraw = m_fullRedraw;
				// The counter goes up and down in try/finally so an exception cannot leave
				// ViewChanged permanently suppressed or m_fullRedraw changed.
				++m_suppressViewChangedEvent;
				try {
					m_fullRedraw = fullRedraw;
					graphicsSupport.PutView(Handle, view);
					PerformLayout(); // Do resultant child adjustments
				}
				finally {
					m_fullRedraw = savedFullRedraw;
					--m_suppressViewChangedEvent;
				}
			}
			else if( fullRedraw ) {
				graphicsSupport.Refresh(Handle);
			}
			return viewChanged;
		}

		bool IMessageFilter.PreFilterMessage(ref Message m)
		{
			switch( m.Msg ) {
				case WM_KEYDOWN:
					// Send key events directly to us, in order to provide
					// shortcuts even when a dialog has the focus.  (But
					// don't do this if the viewer is directly or indirectly
					// a container in the same dialog as the focus.)
					if ( !PreProcessMessage( ref m) ) {
						WndProc(ref m);
					}
					break;
				case WM_MOUSEWHEEL:
					// (Do the same for wheel movements.)
					WndProc(ref m);
					break;
				default:
					return false;
			}
			return true;
		}

		private class OverlayCollection : ViewerOverlayCollection, IDisposable
		{
			private Viewer owner;
			private ViewerOverlay head;
			private ViewerOverlay tail;

			public OverlayCollection(Viewer owner)
			{
				this.owner = owner;
			}

			public override Overlay Create()
			{
				ViewerOverlay ov = new ViewerOverlay(owner, owner.graphicsSupport);
				// Overlays form a doubly linked list; new ones go at the tail, so enumeration runs
				// from oldest to newest.
				ov.Prev = tail;
				if( tail != null ) tail.Next = ov;
				else head = ov;
				tail = ov;
				((Overlay)ov).Disposed += new EventHandler(ov_Disposed);
				return ov;
			}

			/// <summary>
			/// Unlinking on Disposed lets an overlay disposed on its own leave the list, with head
			/// and tail fixed up at the ends.
			/// </summary>
			void ov_Disposed(object sender, EventArgs e)
			{
				ViewerOverlay overlay = (ViewerOverlay)sender;
				if( overlay.Next != null ) overlay.Next.Prev = overlay.Prev;
				else tail = overlay.Prev;
				if( overlay.Prev != null ) overlay.Prev.Next = overlay.Next;
				else head = overlay.Next;
			}

			public override System.Collections.Generic.IEnumerator<Overlay> GetEnumerator()
			{
				return new Enumerator(head);
			}

			public void Dispose()
			{
				// Each overlay's Next is read after it is disposed; ov_Disposed does not clear
				// Next, so the walk can continue.
				for( ViewerOverlay ov = head; ov != null; ov = ov.Next ) {
					((Overlay)ov).Dispose();
				}
				head = null;
				tail = null;
				GC.SuppressFinalize(this);
			}

			private class Enumerator : System.Collections.Generic.IEnumerator<Overlay>
			{
				private ViewerOverlay head;
				private ViewerOverlay current;
				private bool atStart;

				public Enumerator(ViewerOverlay head)
				{
					this.head = head;
					atStart = true;
				}

				public Overlay Current
				{
					get {
						if( current == null ) {
							throw new InvalidOperationException("The enumerator is positioned before the first element of the collection or after the last element.");
						} else {
							return current;
						}
					}
				}

				public void Dispose()
				{
					head = null;
					current = null;
					GC.SuppressFinalize(this);
				}

				object System.Collections.IEnumerator.Current { get { return Current; } }

				public bool MoveNext()
				{
					// The before-start position is told apart from the after-end position by atStart.
					if( current == null ) {
						if( atStart ) {
							current = head;
						}
						atStart = false;
					}
					else {
						current = current.Next;
					}
					return current != null;
				}

				public void Reset()
				{
					current = null;
					atStart = true;
				}
			}
		}
	}

	/// <summary>
	/// Implements Gesture class for graphics windows.  
	/// </summary>
	class GestureImp : Gesture
	{
		/// <summary>
		/// Every ending method nulls this first, so later calls do nothing and the gesture ends
		/// only once.
		/// </summary>
		private Viewer m_viewer; // A null pointer indicates future operations should be a no-op
		private View m_originalView;
		private bool m_flashOnComplete;

		public GestureImp(Viewer viewer) {
			m_viewer = viewer;
			m_originalView = viewer.View;
			m_flashOnComplete = false;
		}

		public override IViewer Viewer { get { return m_viewer; } }

		public override bool ForceRedraw {
			get { return m_flashOnComplete; }
			set { m_flashOnComplete = value; }
		}

		public override void SetView(View view) {
			if( m_viewer != null ) {
				if( m_viewer.PutView(view, false) ) {
					m_viewer.OnViewChanged(new ViewChangedEventArgs(this, m_viewer.View, false));
				}
			}
		}

		public override void Cancel() {
			Viewer viewer = m_viewer; m_viewer = null;
			if( viewer != null ) {
				if( viewer.PutView(m_originalView, false) ) {
					viewer.OnViewChanged(new ViewChangedEventArgs(this, viewer.View, false));
				}
				viewer.ClearGesture();
			}
		}

		public override void Complete() {
			Viewer viewer = m_viewer; m_viewer = null;
			if( viewer != null ) {
				// Putting the current view again applies only a forced redraw; ViewChanged is
				// raised as permanent only when the view differs from the start.
				viewer.PutView(viewer.View, m_flashOnComplete);
				View newView = viewer.View;
				if( newView != m_originalView ) {
					viewer.OnViewChanged(new ViewChangedEventArgs(this, newView, true));
				}
				viewer.ClearGesture();
			}
		}

		public override void Complete(View view) {
			Viewer viewer = m_viewer; m_viewer = null;
			if( viewer != null ) {
				bool repaint = viewer.PutView(view, m_flashOnComplete);
				view = viewer.View;
				// A forced or real repaint reports a permanent change even when the final view
				// matches the original.
				if( repaint || view != m_originalView ) {
					viewer.OnViewChanged(new ViewChangedEventArgs(this, viewer.View, true));
				}
				viewer.ClearGesture();
			}
		}

		/// <summary>Completes the gesture without putting the view to the viewer.</summary>
		/// <param name="view">The view already shown by the viewer.</param>
		public void CompleteWithoutPut(View view) {
			Viewer viewer = m_viewer; m_viewer = null;
			if( viewer != null ) {
				if( view != m_originalView ) {
					viewer.OnViewChanged(new ViewChangedEventArgs(this, view, true));
				}
				viewer.ClearGesture();
			}
		}

		/// <summary>
		/// Disposing a gesture completes it, so an abandoned gesture keeps its view change instead
		/// of reverting it.
		/// </summary>
		public override void Dispose() {
			Complete();
			GC.SuppressFinalize(this);
		}
	}
}
