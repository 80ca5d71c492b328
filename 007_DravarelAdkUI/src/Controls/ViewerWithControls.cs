using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// Implementation of complete set of controls for zooming and panning ADK graphics.
	/// </summary>
	[Serializable,
		DescriptionAttribute("A drawing viewer with standard controls"), 
		DefaultProperty("Window"),
		DefaultEvent("ViewChanged")]
	public class ViewerWithControls : System.Windows.Forms.UserControl, IViewer, IDisplayer
	{
		[Flags]
		private enum DecorationSet : uint
		{
			None =				0x0,			//!< No buttons or decorations
			HorizontalScroll =	(1u << 0),		//!< Horizontal scroll bar
			VerticalScroll =	(1u << 1),		//!< Vertical scroll bar
			ZoomRectangle =		(1u << 2),		//!< Zoom rectangle button
			MouseWheelZoom =	(1u << 3),		//!< Mouse wheel zooming
			MouseWheelPan =		(1u << 4),		//!< Mouse wheel panning
			ZoomExtent =		(1u << 5),		//!< Zoom extent button
			ZoomSlider =		(1u << 6),		//!< Zoom slider
			ExpandView	=		(1u << 7),		//!< Expand View button
			NextPreviousView =	(1u << 8)		//!< Next View and Previous View buttons
		}

		private Viewer innerViewer;
		private System.Windows.Forms.Panel panelBottom;
		private System.Windows.Forms.Panel panelRight;
		private VerticalScrollBar verticalScrollBar1;
		private HorizontalScrollBar horizontalScrollBar1;
		private System.Windows.Forms.Panel panelLeft;
		private System.ComponentModel.IContainer components;


		private System.Windows.Forms.ImageList DecorImages;
		private System.Windows.Forms.ToolBar decorationButtons;
		private ZoomTrackBar zoomTrackBar;
		private CommandProcessor commandProcessor1;
		private ViewHistory m_viewHistory;

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewerWithControls));
			this.innerViewer = new Viewer();
			this.panelLeft = new System.Windows.Forms.Panel();
			this.zoomTrackBar = new ZoomTrackBar();
			this.panelRight = new System.Windows.Forms.Panel();
			this.verticalScrollBar1 = new VerticalScrollBar();
			this.panelBottom = new System.Windows.Forms.Panel();
			this.horizontalScrollBar1 = new HorizontalScrollBar();
			this.DecorImages = new System.Windows.Forms.ImageList(this.components);
			this.commandProcessor1 = new CommandProcessor(this.components);
			this.mousePressSlide1 = new MousePressSlide();
			this.mouseWheelRoll1 = new MouseWheelRoll(this.components);
			this.innerViewer.SuspendLayout();
			this.panelLeft.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.zoomTrackBar)).BeginInit();
			this.panelRight.SuspendLayout();
			this.panelBottom.SuspendLayout();
			this.SuspendLayout();

			// 
			// innerViewer
			//
			this.innerViewer.Controls.Add(this.panelLeft);
			this.innerViewer.Controls.Add(this.panelRight);
			this.innerViewer.Controls.Add(this.panelBottom);
			resources.ApplyResources(this.innerViewer, "innerViewer");
			this.innerViewer.MinimumBottom = 20;
			this.innerViewer.MinimumLeft = 24;
			this.innerViewer.MinimumRight = 20;
			this.innerViewer.Name = "innerViewer";
			this.innerViewer.ViewChanged += new ViewChangedEventHandler(this.innerViewer_ViewChanged);
			// 
			// panelLeft
			// 
			resources.ApplyResources(this.panelLeft, "panelLeft");
			this.panelLeft.Controls.Add(this.zoomTrackBar);
			this.panelLeft.Name = "panelLeft";
			this.panelLeft.Layout += new LayoutEventHandler(this.panel3_Layout);
			// 
			// zoomTrackBar
			// 
			resources.ApplyResources(this.zoomTrackBar, "zoomTrackBar");
			this.zoomTrackBar.LargeChange = 21;
			this.zoomTrackBar.Maximum = 164;
			this.zoomTrackBar.Name = "zoomTrackBar";
			this.zoomTrackBar.SmallChange = 6;
			this.zoomTrackBar.TickFrequency = 41;
			this.zoomTrackBar.TickStyle = TickStyle.None;
			this.zoomTrackBar.Value = 82;
			this.zoomTrackBar.Viewer = innerViewer;
			// 
			// panelRight
			// 
			resources.ApplyResources(this.panelRight, "panelRight");
			this.panelRight.Controls.Add(this.verticalScrollBar1);
			this.panelRight.Name = "panelRight";
			// 
			// verticalScrollBar1
			// 
			resources.ApplyResources(this.verticalScrollBar1, "verticalScrollBar1");
			this.verticalScrollBar1.Name = "verticalScrollBar1";
			this.verticalScrollBar1.TabStop = false;
			this.verticalScrollBar1.Scroll += new ScrollDoubleBar.ScrollEventHandler(this.verticalScrollBar1_Scroll);
			// 
			// panelBottom
			// 
			resources.ApplyResources(this.panelBottom, "panelBottom");
			this.panelBottom.Controls.Add(this.horizontalScrollBar1);
			this.panelBottom.Name = "panelBottom";
			// 
			// horizontalScrollBar1
			// 
			resources.ApplyResources(this.horizontalScrollBar1, "horizontalScrollBar1");
			this.horizontalScrollBar1.Name = "horizontalScrollBar1";
			this.horizontalScrollBar1.TabStop = false;
			this.horizontalScrollBar1.Scroll += new ScrollDoubleBar.ScrollEventHandler(this.horizontalScrollBar1_Scroll);
			// 
			// DecorImages
			// 
			this.DecorImages.ImageStream = (System.Windows.Forms.ImageListStreamer)(resources.GetObject("DecorImages.ImageStream"));
			this.DecorImages.TransparentColor = System.Drawing.Color.Transparent;
			this.DecorImages.Images.SetKeyName(0, "");
			this.DecorImages.Images.SetKeyName(1, "");
			this.DecorImages.Images.SetKeyName(2, "");
			this.DecorImages.Images.SetKeyName(3, "");
			this.DecorImages.Images.SetKeyName(4, "");
			//
			// mouseSlide
			//
			this.mousePressSlide1.Viewer = innerViewer;
			//
			// mouseWheelRoll1
			//
			this.mouseWheelRoll1.Viewer = innerViewer;
			// 
			// ViewerWithControls
			// 
			this.Controls.Add(this.innerViewer);
			this.Name = "ViewerWithControls";
			resources.ApplyResources(this, "$this");
			this.innerViewer.ResumeLayout(false);
			this.panelLeft.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.zoomTrackBar)).EndInit();
			this.panelRight.ResumeLayout(false);
			this.panelBottom.ResumeLayout(false);
			this.ResumeLayout(false);

		}

		/// <summary>
		/// The command processor which controls an application-selected command which 
		/// has certain mouse behaviours, which are modally applied in the Viewer control.
		/// </summary>
		/// <remarks>This property may be set, causing the ViewerWithControls to use 
		/// the specified CommandProcessor, by whichever application is handling a specific 
		/// command.  (Such a command can be set to run from any Button such as the ToolBar 
		/// buttons.)  In this way, until such a command completes, the mouse buttons provide 
		/// specific, non-standard behaviours.
		/// </remarks>
		[
		Description("The CommandProcessor which manages any current command for this control"),
		Category ("Behavior")
		]
		public ICommandProcessor CommandProcessor
		{
			get
			{
				return this.innerViewer.CommandProcessor;
			}
			set
			{
				// Null is refused; ResetCommandProcessor restores the built-in processor instead.
				if (value == null)
					throw new ArgumentNullException();

				// The reference test skips reassignment when the same processor is set again; both
				// the viewer and the zoom-rectangle button must hold the same processor or the
				// button's command would run against a different one.
				if ((object)value != this.innerViewer.CommandProcessor)
				{
					this.innerViewer.CommandProcessor = value;
					this.Lollipop.CommandProcessor = value;
				}
			}
		}

		private void ResetCommandProcessor()
		{
			this.CommandProcessor = this.commandProcessor1;
		}

		private bool ShouldSerializeCommandProcessor()
		{
			// The property is serialised only when an application has replaced the built-in
			// processor.
			return !object.ReferenceEquals(this.innerViewer.CommandProcessor, this.commandProcessor1);
		}

		/// <summary>
		/// The space reserved to display user-added buttons
		/// </summary>
		[
		Description("The space for built-in and application-provided command buttons"),
		Category ("Appearance")
		]
		public ToolBar DecorationButtons
		{
			get
			{
				return this.decorationButtons;
			}
		}
		
		/// <summary>
		/// Get or set the ZoomRectangle button present
		/// </summary>
		/// <remarks>In this representation there are a number of optional buttons for specifically
		/// positioning the design in its window (or on the screen) by wider-than-local gestures.
		/// One set are the ZoomRectangle and ZoomExtent ("lollipop" and "shreddie") buttons,
		/// creating zoom-rectangle or zoom-extent gestures</remarks>
		[
		Description("Defines whether the ZoomRectangle (lollipop) button is shown"),
		DefaultValue(true),
		Category ("Appearance")
		]
		public bool ZoomRectangle
		{
			get
			{
				return (this.m_decorationsVisible & DecorationSet.ZoomRectangle) != 0;
			}
			set
			{
				if (value)
					this.m_decorationsVisible |= DecorationSet.ZoomRectangle;
				else
					this.m_decorationsVisible &= ~DecorationSet.ZoomRectangle;
				this.Lollipop.Visible = value;
				this.setMargins();
			}
		}

		/// <summary>
		/// Get or Set the HorizontalScroll bar present
		/// </summary>
		[
		Description("Defines whether the horizontal scroll bar is shown"),
		DefaultValue(true),
		Category ("Appearance")
		]
		public bool HorizontalScrollVisible
		{
			get
			{
				return (this.m_decorationsVisible & DecorationSet.HorizontalScroll) != 0;
			}
			set
			{
				if (value)
					this.m_decorationsVisible |= DecorationSet.HorizontalScroll;
				else
					this.m_decorationsVisible &= ~DecorationSet.HorizontalScroll;
				this.horizontalScrollBar1.Visible = value;
				this.setMargins();
			}
		}

		/// <summary>
		/// Get or Set the Vertical Scroll bar presence
		/// </summary>
		[
		Description("Defines whether the vertical scroll bar is shown"),
		DefaultValue(true),
		Category ("Appearance")
		]
		public bool VerticalScrollVisible
		{
			get
			{
				return (this.m_decorationsVisible & DecorationSet.VerticalScroll) != 0;
			}
			set
			{
				if (value)
					this.m_decorationsVisible |= DecorationSet.VerticalScroll;
				else
					this.m_decorationsVisible &= ~DecorationSet.VerticalScroll;
				this.verticalScrollBar1.Visible = value;
				this.setMargins();
			}
		}

		/// <summary>
		/// Get or set enable/disable mouse wheel zooming
		/// </summary>
		[
		Description("Defines whether mouse wheel roll performs a zoom"),
		DefaultValue(true),
		Category ("Mouse")
		]
		public bool MouseWheelZoom
		{
			get
			{
				return (this.m_decorationsVisible & DecorationSet.MouseWheelZoom) != 0;
			}
			set
			{
				if (value)
				{
					this.m_decorationsVisible |= DecorationSet.MouseWheelZoom;
					// Detaching the viewer from the wheel handler is what disables wheel zooming;
					// there is no separate enabled flag.
					this.mouseWheelRoll1.Viewer = this.innerViewer;
				}
				else
				{
					this.m_decorationsVisible &= ~DecorationSet.MouseWheelZoom;
					this.mouseWheelRoll1.Viewer = null;
				}
			}
		}

		/// <summary>
		/// Get or set enable/disable MouseWheel pan
		/// </summary>
		[
		Description("Defines whether mouse wheel press-slide-release pans the graphics"),
		DefaultValue(true),
		Category ("Mouse")
		]
		public bool MouseWheelPan
		{
			get
			{
				return (this.m_decorationsVisible & DecorationSet.MouseWheelPan) != 0;
			}
			set
			{
				if (value)
				{
					this.m_decorationsVisible |= DecorationSet.MouseWheelPan;
					// Detaching the viewer from the press-slide handler is what disables wheel
					// panning.
					this.mousePressSlide1.Viewer = this.innerViewer;
				}
				else
				{
					this.m_decorationsVisible &= ~DecorationSet.MouseWheelPan;
					this.mousePressSlide1.Viewer = null;
				}
			}
		}

		/// <summary>
		/// Present the ZoomExtent (shreddie) buttons
		/// </summary>
		[
		Description("Defines whether the zoom extent (shreddie) button should be shown"),
		DefaultValue(true),
		Category ("Appearance")
		]
		public bool ZoomExtentButton
		{
			get
			{
				return (this.m_decorationsVisible & DecorationSet.ZoomExtent) != 0;
			}
			set
			{
				if (value)
					this.m_decorationsVisible |= DecorationSet.ZoomExtent;
				else
					this.m_decorationsVisible &= ~DecorationSet.ZoomExtent;
				this.Shreddie.Visible = value;
				this.setMargins();
			}
		}

		/// <summary>
		/// Get or set present ExpandView button capability
		/// </summary>
		[
		Description("Defines whether the Expand View button should be shown"),
		DefaultValue(true),
		Category ("Appearance")
		]
		public bool ExpandViewButton
		{
			get
			{
				return (this.m_decorationsVisible & DecorationSet.ExpandView) != 0;
			}
			set
			{
				if (value)
					this.m_decorationsVisible |= DecorationSet.ExpandView;
				else
					this.m_decorationsVisible &= ~DecorationSet.ExpandView;
				this.Expand.Visible = value;
				this.setMargins();
			}
		}

		/// <summary>
		/// Get or set present Next and Previous View buttons capability
		/// </summary>
		[
		Description("Defines whether the Next View and Previous View buttons should be shown"),
		DefaultValue(true),
		Category ("Appearance")
		]
		public bool NextPreviousViewButtons
		{
			get
			{
				return (this.m_decorationsVisible & DecorationSet.NextPreviousView) != 0;
			}
			set
			{
				if (value)
					this.m_decorationsVisible |= DecorationSet.NextPreviousView;
				else
					this.m_decorationsVisible &= ~DecorationSet.NextPreviousView;
				this.Next.Visible = value;
				this.Previous.Visible = value;
				this.setMargins();
			}
		}

		/// <summary>
		/// Enact or suppress the ZoomTrackBar control (freese button)
		/// </summary>
		[
		Description("Defines whether the zoom slider should be shown"),
		DefaultValue(true),
		Category ("Appearance")
		]
		public bool ZoomSlider
		{
			get
			{
				return (this.m_decorationsVisible & DecorationSet.ZoomSlider) != 0;
			}
			set
			{
				if (value)
					this.m_decorationsVisible |= DecorationSet.ZoomSlider;
				else
					this.m_decorationsVisible &= ~DecorationSet.ZoomSlider;
				this.zoomTrackBar.Visible = value;
				this.setMargins();
			}
		}

		/// <summary>
		/// The left margin is needed while any built-in left decoration or any application-added
		/// toolbar button is visible.
		/// </summary>
		private bool anyDecorationButtons()
		{
			if ((this.m_decorationsVisible & (
				DecorationSet.ZoomRectangle | 
				DecorationSet.ZoomExtent | 
				DecorationSet.ZoomSlider | 
				DecorationSet.ExpandView |
				DecorationSet.NextPreviousView)) != 0)
				return true;

			foreach (ToolBarButton button in this.decorationButtons.Buttons)
				if (button.Visible)
					return true;

			return false;
		}

		private System.Nullable<Extent> m_nominalExtent = null;
		/// <summary>
		/// Get or set the nominal extent of the view
		/// </summary>
		[
		Description("Represents the nominal extent of the view"),
		DefaultValue((string)null),
		Category ("Data")
		]
		public System.Nullable<Extent> NominalExtent
		{
			get
			{
				return this.m_nominalExtent;
			}
			set
			{
				this.m_nominalExtent = value;
				this.setScrollBarExtents();
			}
		}

		/// <summary>
		/// The <see cref="ViewHistory" /> object associated with this viewer.
		/// </summary>
		[
		Description("The ViewHistory component for this viewer."),
		Category("Behavior")
		]
		public ViewHistory ViewHistory
		{
			get
			{
				return this.m_viewHistory;
			}
		}

		///<summary>
		/// Create a ViewerWithControls
		///</summary>
		public ViewerWithControls()
		{
			InitializeComponent();

			this.decorationButtons = new ToolBar();
			// 
			// lollipopButton
			// 
			this.Lollipop = new ZoomRectangleToolbarButton();
			this.Lollipop.CommandProcessor = this.commandProcessor1;
			this.Lollipop.Enabled = false;
			this.Lollipop.ImageIndex = 0;
			this.Lollipop.Name = "Lollipop";
			this.Lollipop.ToolTipText = Dravarel.Adk.resources_adkctls.LollipopToolTipText;
			this.Lollipop.Viewer = this.innerViewer;
			// 
			// shreddieButton
			// 
			this.Shreddie = new ZoomExtentToolbarButton();
			this.Shreddie.Enabled = false;
			this.Shreddie.ImageIndex = 1;
			this.Shreddie.Name = "Shreddie";
			this.Shreddie.ToolTipText = Dravarel.Adk.resources_adkctls.ShreddieToolTipText;
			this.Shreddie.Viewer = this.innerViewer;
			// 
			// expandButton
			// 
			this.Expand = new ExpandViewToolbarButton();
			this.Expand.Enabled = false;
			this.Expand.ImageIndex = 2;
			this.Expand.Name = "Expand";
			this.Expand.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton;
			this.Expand.ToolTipText = Dravarel.Adk.resources_adkctls.ExpandToolTipText;
			this.Expand.Viewer = this.innerViewer;
			// 
			// previousButton
			// 
			this.Previous = new PreviousViewToolbarButton();
			this.Previous.Enabled = false;
			this.Previous.ImageIndex = 3;
			this.Previous.Name = "Previous";
			this.Previous.ToolTipText = Dravarel.Adk.resources_adkctls.PreviousToolTipText;
			this.Previous.ViewHistory = null;
			// 
			// nextButton
			// 
			this.Next = new NextViewToolbarButton();
			this.Next.Enabled = false;
			this.Next.ImageIndex = 4;
			this.Next.Name = "Next";
			this.Next.ToolTipText = Dravarel.Adk.resources_adkctls.NextToolTipText;
			this.Next.ViewHistory = null;
			// 
			// DecorationButtons
			// 
			this.decorationButtons.Appearance = System.Windows.Forms.ToolBarAppearance.Flat;
			this.decorationButtons.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
						this.Lollipop,
						this.Shreddie,
						this.Expand,
						this.Previous,
						this.Next
				});
			// The buttons hook their toolbar's ButtonClick when their viewer is set, so it is set
			// again now that they have the toolbar as Parent.
			this.Lollipop.Viewer = this.innerViewer;
			this.Shreddie.Viewer = this.innerViewer;
			this.Expand.Viewer = this.innerViewer;
			this.decorationButtons.Divider = false;
			this.decorationButtons.DropDownArrows = true;
			this.decorationButtons.ImageList = this.DecorImages;
			this.decorationButtons.Location = new System.Drawing.Point(0, 0);
			this.decorationButtons.Name = "decorationButtons";
			this.decorationButtons.ShowToolTips = true;
			this.decorationButtons.Size = new System.Drawing.Size(24, 114);
			this.decorationButtons.TabIndex = 3;
			this.panelLeft.Controls.Add(this.decorationButtons);
			// Docking left then clearing the dock lets the toolbar take its preferred size once
			// while staying positioned by panel3_Layout afterwards.
			this.decorationButtons.Dock = DockStyle.Left;
			this.decorationButtons.Dock = DockStyle.None;

			// Margins are taken from system metrics here, replacing the fixed designer values, so
			// they match the scroll bar sizes on the running system.
			this.innerViewer.MinimumBottom = System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight;
			this.innerViewer.MinimumLeft = this.decorationButtons.PreferredSize.Width;
			this.innerViewer.MinimumRight = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth;
			
			this.verticalScrollBar1.Width = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth;
			this.horizontalScrollBar1.Height = System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight;

            // Every decoration starts visible, matching each property's DefaultValue of true.
            this.m_decorationsVisible =
				DecorationSet.HorizontalScroll |
				DecorationSet.VerticalScroll |
				DecorationSet.ZoomRectangle |
				DecorationSet.MouseWheelZoom |
				DecorationSet.MouseWheelPan |
				DecorationSet.ZoomExtent |
				DecorationSet.ZoomSlider |
				DecorationSet.ExpandView |
				DecorationSet.NextPreviousView;

			this.innerViewer.CommandProcessor = this.commandProcessor1;

			// The history is created after the viewer has its processor, then shared by the
			// Previous and Next buttons so they step through the same list.
			this.m_viewHistory = new ViewHistory();
			this.m_viewHistory.Viewer = this.innerViewer;
			this.Previous.ViewHistory = this.m_viewHistory;
			this.Next.ViewHistory = this.m_viewHistory;
		}

		/// <summary>
		/// Handles ViewChanged events on nested Viewer
		/// </summary>
		protected virtual void OnViewChanged(
			ViewChangedEventArgs e)
		{
			View view = this.innerViewer.View;

			// While a scroll-bar drag is in progress the bar itself is the source of the view
			// change, so writing its values back here would fight the thumb the user is dragging.
			if (this.m_scrollGesture == null)
			{
				// Maintain scroll bars in step
				double rotation = view.Rotation;
				// Unit vectors along the view's screen axes after rotation; the scroll bars
				// measure the centre along these axes from the model origin, so a view rotated by
				// 90 degrees scrolls horizontally along model Y.
				Vector vx = new Vector(Math.Cos(rotation), Math.Sin(rotation), 0);
				Vector vy = new Vector(-Math.Sin(rotation), Math.Cos(rotation), 0);
				Point zz = new Point(0, 0, 0);
				double x = vx.Dot(view.Center - zz);
				double y = vy.Dot(view.Center - zz);
				// The bar spans the visible strip: a centre at x = 100 with width 40 gives 80 to
				// 120.
				this.horizontalScrollBar1.ValueFirst = x - 0.5 * view.Width;
				this.horizontalScrollBar1.ValueLast = x + 0.5 * view.Width;
				// The vertical bar runs top to bottom, so its Last end takes the lower model edge
				// and its First end the upper; swapping these would invert the bar against the
				// drawing.
				this.verticalScrollBar1.ValueLast = y - 0.5 * view.Height;
				this.verticalScrollBar1.ValueFirst = y + 0.5 * view.Height;
			}

			if (this.ViewChanged != null)
				this.ViewChanged(this, e);
		}

		/// <summary>
		/// Handles a WindowChanged events on this ViewerWithControls object
		/// </summary>
		protected virtual void OnWindowChanged(EventArgs e)
		{
			if (this.WindowChanged != null)
				this.WindowChanged(this, e);
		}

		/// <summary>
		/// Overridden to maintain scroll bars when viewer resizes.
		/// </summary>
		protected override void OnSizeChanged(EventArgs e)
		{
			// Resizing changes the visible width and height, so the thumb span is recomputed even
			// outside any view-change event.
			base.OnSizeChanged (e);
			Dravarel.Adk.View view = this.View;
			double rotation = view.Rotation;
			Vector vx = new Vector(Math.Cos(rotation), Math.Sin(rotation), 0);
			Vector vy = new Vector(-Math.Sin(rotation), Math.Cos(rotation), 0);
			Point zz = new Point(0, 0, 0);
			double x = vx.Dot(view.Center - zz);
			double y = vy.Dot(view.Center - zz);
			this.horizontalScrollBar1.ValueFirst = x - 0.5 * view.Width;
			this.horizontalScrollBar1.ValueLast = x + 0.5 * view.Width;
			this.verticalScrollBar1.ValueLast = y - 0.5 * view.Height;
			this.verticalScrollBar1.ValueFirst = y + 0.5 * view.Height;
		}

		/// <summary>
		/// Overridden to turn off scaling of children of this control.
		/// </summary>
		protected override bool ScaleChildren
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Overridden to release allocated managed and unmanaged resources.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( this.components != null )
					this.components.Dispose();

				// The view history is not in the components container, so it is disposed here
				// separately.
				if (this.m_viewHistory != null)
					this.m_viewHistory.Dispose();
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// Overridden to cause rendering.
		/// </summary>
		public override void Refresh()
		{
			// The inner viewer is refreshed first so the drawing is rendered before this control
			// and its decorations repaint.
			this.innerViewer.Refresh ();
			base.Refresh();
		}

		/// <summary>
		/// Each margin collapses to zero when its decoration is hidden, giving that space back to
		/// the drawing.
		/// </summary>
		private void setMargins()
		{
			this.innerViewer.MinimumRight = this.VerticalScrollVisible ? System.Windows.Forms.SystemInformation.VerticalScrollBarWidth : 0;
			this.innerViewer.MinimumBottom = this.HorizontalScrollVisible ? System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight : 0;
			this.innerViewer.MinimumLeft = this.anyDecorationButtons() ? this.decorationButtons.PreferredSize.Width : 0;
		}

		private void horizontalScrollBar1_Scroll(object sender, ScrollDoubleBar.ScrollEventArgs e)
		{
			Point reference = new Point(0, 0, 0);
			View view = this.innerViewer.View;
			Point oldCenter = view.Center;
			double rotation = view.Rotation;
			Vector vectorX = new Vector(Math.Cos(rotation), Math.Sin(rotation), 0);
			// Only the component of the move along the rotated X axis is applied, so horizontal
			// scrolling never shifts the view along the vertical screen axis.
			Vector displacement = vectorX * 
				((e.NewValueLow + e.NewValueHigh) / 2 - vectorX.Dot(oldCenter - reference));
			// EndScroll closes the gesture opened by earlier scroll events; the field is cleared
			// before Complete so that the ViewChanged raised by completing sees no gesture and
			// resynchronises the bars.
			if(e.Type == ScrollEventType.EndScroll)
			{
				Gesture gesture = this.m_scrollGesture;
				this.m_scrollGesture = null;
				// With no open gesture (a click that moved nothing) the end event changes nothing.
				if(gesture != null)
				{
					view.Center = oldCenter + displacement;
					gesture.Complete(view);
				}
			}
			else if (displacement.Length * 10E5 > view.Width)
			{
				// One gesture covers the whole drag; it is created on the first real move and
				// reused until EndScroll.
				if (this.m_scrollGesture == null)
					this.m_scrollGesture = this.innerViewer.CreateGesture();

				view.Center = oldCenter + displacement;
				this.m_scrollGesture.SetView(view);

				// The viewer may adjust the requested view, so the bar values are recomputed from
				// the view actually applied, keeping the thumb in step with what is shown.
				view = this.innerViewer.View;
				rotation = view.Rotation;
				vectorX = new Vector(Math.Cos(rotation), Math.Sin(rotation), 0);
				e.NewValueLow = vectorX.Dot(view.Center - reference) - 0.5 * view.Width;
				e.NewValueHigh = vectorX.Dot(view.Center - reference) + 0.5 * view.Width;
			}
		}

		private void verticalScrollBar1_Scroll(object sender, ScrollDoubleBar.ScrollEventArgs e)
		{
			Point reference = new Point(0, 0, 0);
			View view = this.innerViewer.View;
			Point oldCenter = view.Center;
			double rotation = view.Rotation;
			Vector vectorY = new Vector(-Math.Sin(rotation), Math.Cos(rotation), 0);
			// Only the component along the rotated Y axis is applied, so vertical scrolling never
			// shifts the view horizontally.
			Vector displacement = vectorY * 
				((e.NewValueLow + e.NewValueHigh) / 2 - vectorY.Dot(oldCenter - reference));
			if(e.Type == ScrollEventType.EndScroll)
			{
				Gesture gesture = this.m_scrollGesture;
				this.m_scrollGesture = null;
				if(gesture != null)
				{
					view.Center = oldCenter + displacement;
					gesture.Complete(view);
				}
			} 
			else if (displacement.Length * 10E5 > view.Height)
			{
				if (this.m_scrollGesture == null)
					this.m_scrollGesture = this.innerViewer.CreateGesture();

				view.Center = oldCenter + displacement;
				this.m_scrollGesture.SetView(view);

				view = this.innerViewer.View;
				rotation = view.Rotation;
				vectorY = new Vector(-Math.Sin(rotation), Math.Cos(rotation), 0);
				// As in OnViewChanged, the high end of the vertical bar takes the lower model
				// edge, so High and Low are assigned crosswise here.
				e.NewValueHigh = vectorY.Dot(view.Center - reference) - 0.5 * view.Height;
				e.NewValueLow = vectorY.Dot(view.Center - reference) + 0.5 * view.Height;
			}
		}

		private void innerViewer_ViewChanged(object sender, ViewChangedEventArgs e)
		{
			this.OnViewChanged(e);
		}

		private MouseWheelRoll mouseWheelRoll1;
		private MousePressSlide mousePressSlide1;

		private ZoomExtentToolbarButton Shreddie;
		private Gesture m_scrollGesture = null;
		private ZoomRectangleToolbarButton Lollipop;
		private ExpandViewToolbarButton Expand;
		private PreviousViewToolbarButton Previous;
		private NextViewToolbarButton Next;
		private DecorationSet m_decorationsVisible = DecorationSet.None;

		/// <summary>
		/// The slider fills the left panel below the toolbar; with no toolbar buttons visible it
		/// takes the full panel height.
		/// </summary>
		private void panel3_Layout(object sender, LayoutEventArgs e)
		{
			if (this.anyDecorationButtons()) 
			{
				Size prefectSize = this.decorationButtons.PreferredSize;

				this.decorationButtons.Location = new System.Drawing.Point(0, 0);
				this.decorationButtons.Width = prefectSize.Width;

				this.zoomTrackBar.Location = new System.Drawing.Point(0, prefectSize.Height);
				this.zoomTrackBar.Width = prefectSize.Width;
				this.zoomTrackBar.Height = this.panelLeft.Height - prefectSize.Height;
			} 
			else 
			{
				this.zoomTrackBar.Location = new System.Drawing.Point(0, 0);
				this.zoomTrackBar.Height = this.panelLeft.Height;
			}
		}

        private void setScrollBarExtents()
        {
            // This can run from the NominalExtent setter before a window is attached; with no
            // window the scroll ranges are left as they were.
            Dravarel.Adk.Window window = this.innerViewer == null ? null : this.innerViewer.Window;
            if (window != null)
            {
                View defaultView = window.DefaultSavedView.View;
                double rotation = defaultView.Rotation;
                double viewWidth = defaultView.Width;
                double viewHeight = defaultView.Height;
                Point viewCenter = defaultView.Center;
                // A NORMAL projection scrolls over the whole paper centred on the origin; other
                // projections use the nominal extent if one is set, else the default saved view.
                if (View.ProjectionType.NORMAL == defaultView.ViewType)
                {
                    Paper paper = window.Paper;
                    viewWidth = paper.Width;
                    viewHeight = paper.Height;
                    viewCenter = new Point(0, 0, 0);
                }
                else
                {
                    if (this.m_nominalExtent != null)
                    {
                        Point lower = this.m_nominalExtent.Value.Lo;
                        Vector extentDistance = this.m_nominalExtent.Value.Hi - lower;
                        // Width and height come straight from the extent's X and Y spans: Lo (0,0)
                        // and Hi (200,100) give 200 by 100 centred at (100,50).
                        viewWidth = extentDistance.X;
                        viewHeight = extentDistance.Y;
                        viewCenter = lower + extentDistance / 2;
                    }
                }
                Vector vx = new Vector(Math.Cos(rotation), Math.Sin(rotation), 0);
                Vector vy = new Vector(-Math.Sin(rotation), Math.Cos(rotation), 0);
                Point zz = new Point(0, 0, 0);
                double x = vx.Dot(viewCenter - zz);
                double y = vy.Dot(viewCenter - zz);
                // First and Last set the scrollable range, whereas OnViewChanged sets ValueFirst
                // and ValueLast, the thumb within that range.
                this.horizontalScrollBar1.First = x - 0.5 * viewWidth;
                this.horizontalScrollBar1.Last = x + 0.5 * viewWidth;
                this.verticalScrollBar1.Last = y - 0.5 * viewHeight;
                this.verticalScrollBar1.First = y + 0.5 * viewHeight;
            }
        }

        #region IViewer+IDisplayer members

        /// <summary>
        /// Get or set the window displayed in this viewer.
        /// </summary>
        /// <remarks>If the value of the property is changed, the Viewer is redisplayed.</remarks>
        [
        Description("The MicroGDS window to be displayed"),
        DefaultValue((string)null),
        Category("Data")
        ]
        public Dravarel.Adk.Window Window
        {
            get
            {
                if (this.innerViewer == null)
                    return null;
                else
                    return this.innerViewer.Window;
            }
            set
            {
                if (this.innerViewer != null)
                    this.innerViewer.Window = value;
                // The scroll ranges depend on the new window's paper or default view, so they are
                // reset after the window is assigned, and the bars are disabled while no window is
                // shown.
                this.setScrollBarExtents();
                this.horizontalScrollBar1.Enabled = value != null;
                this.verticalScrollBar1.Enabled = value != null;
                this.OnWindowChanged(EventArgs.Empty);
            }
        }

        /// <summary>
        /// Get or set the display settings in use in this viewer.
        /// </summary>
        public DisplaySettings Settings
        {
            get
            {
                if (this.innerViewer == null)
                    return null;
                else
                    return this.innerViewer.Settings;
            }
            set
            {
                if (this.innerViewer != null)
                    this.innerViewer.Settings = value;
            }
        }

        /// <summary>
        /// Get or set the view to display in this window.
        /// </summary>
        [
        Description("The View applied to the Window"),
        Category("Data")
        ]
        public Dravarel.Adk.View View
        {
            get
            {
                if (this.innerViewer == null)
                {
                    // With no inner viewer the default View value is returned rather than null.
                    return default(Dravarel.Adk.View);
                }
                else
                    return this.innerViewer.View;
            }
        }

		/// <remarks>
		/// <para>The ViewChanged event is raised when the View property is set, either by the user 
		/// or within a component.</para>
		/// </remarks>
		[
		Description("The View property has changed"),
		Category("Behavior")
		]
		public event ViewChangedEventHandler ViewChanged;

		/// <remarks>
		/// <para>The WindowChanged event is raised when the Window property value is set and any 
		/// consequent handlers have been completed.</para>
		/// </remarks>
		[
		Description("The Window property has been set to a new value"),
		Category("Behavior")
		]
		public event System.EventHandler WindowChanged;

		/// <summary>
		/// A factory for creating gestures for this display surface.
		/// </summary>
		/// <remarks>Specific IDisplayerSurface classes create specific types of Gesture objects.
		/// They are instructed to <see cref="Gesture.Complete">complete</see> or 
		/// <see cref="Gesture.Cancel">cancel</see> by the creating component.</remarks>
		public Gesture CreateGesture()
		{
			if (this.innerViewer == null)
				return null;
			else
				return this.innerViewer.CreateGesture();
		}

		/// <summary>
		/// Set the viewer's view.
		/// </summary>
		/// <remarks>Oriented along horizonal and vertical axes.</remarks>
		[
		Description("Changes the Viewer's View"),
		Category("Action")
		]
		public void SetView(Dravarel.Adk.View view)
		{
			if (this.innerViewer != null)
				this.innerViewer.SetView(view);
		}

		/// <summary>
		/// Get the viewport of this viewer, in display coordinates.
		/// </summary>
		/// <value>The viewport of this viewer.  The RectangleF structure contains
		/// the distance of the viewport from the origin and its width and height.
		/// </value>
		public RectangleF Viewport
		{
			get
			{
				return this.innerViewer.Viewport;
			}
		}

		/// <summary>
		/// Convert from model coordinates to display coordinates.
		/// </summary>
		/// <param name="modelPoint">Point to convert</param>
		/// <returns>The converted point</returns>
		public Point ToDisplay(Point modelPoint)
		{
			return this.innerViewer.ToDisplay(modelPoint);
		}

		/// <summary>
		/// Convert from display coordintes to model coordinates.
		/// </summary>
		/// <param name="displayPoint">Point to convert</param>
		/// <returns>The converted point</returns>
		public Point ToModel(Point displayPoint)
		{
			return this.innerViewer.ToModel(displayPoint);
		}

		/// <summary>
		/// Get the overlay collection attached to the viewer.
		/// </summary>
		[
		Description("The collection of Overlay objects attached to this viewer"),
		Category("Appearance")
		]
		public ViewerOverlayCollection Overlays
		{
			get
			{
				return this.innerViewer.Overlays;
			}
		}

		/// <summary>
		/// Get the design attached to the viewer for selection
		/// and modification as embedded graphics.
		/// </summary>
		public Selection ExtraData
		{
			get
			{
				return this.innerViewer.ExtraData;
			}
		}

		/// <summary>
		/// Get the design attached to the viewer for drawing
		/// above standard ADK design.
		/// </summary>
		/// <remarks>Manipulation of the presentation of this design should be 
		/// made through the legend at Layer Number -99.</remarks>
		public Presentation ExtraDataPresentation
		{
			get
			{
				return this.innerViewer.ExtraDataPresentation;
			}
		}
		#endregion
	}
}
