using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// A toolbar button which zooms a viewer to the extent of its window.
	/// </summary>
	[Serializable()]
	[Description("A toolbar button specialized for use as the Zoom Extent (\"shreddie\") command")]
	[DefaultProperty("Viewer")]
	public class ZoomExtentToolbarButton : ToolBarButton
	{
		private IViewer victim;

		/// <summary>
		/// Creates the button, initially disabled.
		/// </summary>
		public ZoomExtentToolbarButton()
		{
			Style = ToolBarButtonStyle.PushButton;
			Enabled = false;
		}

		/// <summary>Gets or sets the viewer this button can affect.</summary>
		[Description("Gets or sets the Viewer this button can affect")]
		[Category("Behavior")]
		[DefaultValue(null)]
		public IViewer Viewer
		{
			get { return victim; }
			set {
				// Detach from the old viewer first so its WindowChanged event stops updating this
				// button after the swap.
				detach();
				victim = value;
				if( victim != null ) {
					attach();
				}
			}
		}

		/// <summary>
		/// Sets the viewer's View so that the whole extent of its window is shown.
		/// </summary>
		/// <param name="vwr">The viewer to zoom.</param>
		public static void ZoomExtent(IViewer vwr)
		{
			// Nothing happens when the viewer has no window.
			Window window = vwr.Window;
			if( window == null ) {
				return;
			}
			View view = vwr.View;
			Extent extent = window.Extent;
			// A degenerate extent is skipped, leaving the view unchanged.
			if( !extent.IsDegenerate ) {
				if( view.IsPerspective ) {
					// A perspective view looks at the extent's midpoint and moves its distance to
					// fit; other views fit the extent directly.
					view.Look = extent.Lo.Interp(extent.Hi, 0.5);
					view.SetDistanceToFit(extent);
				}
				else {
					view.SetExtentToFit(extent);
				}
				vwr.SetView(view);
			}
		}

		/// <summary>
		/// Dispose of internal resources.
		/// </summary>
		/// <param name="disposing">If true, the class is disposing.</param>
		protected override void Dispose(bool disposing)
		{
			if( disposing ) {
				detach();
			}
			base.Dispose(disposing);
		}

		private void attach()
		{
			// ButtonClick is raised on the toolbar, not the button, so the handler can be hooked
			// only when the button already has a parent.
			if( Parent != null ) {
				Parent.ButtonClick += new ToolBarButtonClickEventHandler(buttonClick);
			}
			if( victim != null ) {
				victim.WindowChanged += new EventHandler(victimWriggled);
			}
			setEnabled();
		}

		private void detach()
		{
			if( victim != null ) {
				victim.WindowChanged -= new EventHandler(victimWriggled);
			}
			if( Parent != null ) {
				Parent.ButtonClick -= new ToolBarButtonClickEventHandler(buttonClick);
			}
		}

		private void setEnabled()
		{
			Enabled = victim != null && victim.Window != null;
		}

		private void buttonClick(object sender, ToolBarButtonClickEventArgs e)
		{
			// The toolbar raises one ButtonClick event for all its buttons, so ignore clicks on
			// other buttons.
			if( e.Button == this && victim != null ) {
				ZoomExtent(victim);
			}
		}

		private void victimWriggled(object sender, EventArgs e)
		{
			setEnabled();
		}
	}
}
