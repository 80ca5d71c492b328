using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// A menu item which zooms a viewer to the extent of its window.
	/// </summary>
	[Serializable()]
	[Description("A menu item specialized for use as the Zoom Extent (\"shreddie\") command")]
	[DefaultProperty("Viewer")]
	public class ZoomExtentMenuItem : MenuItem
	{
		private IViewer victim;

		/// <summary>
		/// Creates the menu item, initially disabled.
		/// </summary>
		public ZoomExtentMenuItem()
		{
			Enabled = false;
		}

		/// <summary>Gets or sets the viewer to which this command applies.</summary>
		[Description("Gets or sets the Viewer to which this command applies")]
		[Category("Behavior")]
		[DefaultValue(null)]
		public IViewer Viewer
		{
			get { return victim; }
			set {
				detach();
				victim = value;
				if( victim != null ) {
					attach();
				}
				setEnabled();
			}
		}

		/// <summary>
		/// Zooms the viewer to its extent and raises the Click event.
		/// </summary>
		/// <param name="e">Event arguments.</param>
		protected override void OnClick(EventArgs e)
		{
			// ZoomExtent reads the viewer without a null check, so the item relies on staying
			// disabled while no viewer is set.
			ZoomExtentToolbarButton.ZoomExtent(victim);
			base.OnClick(e);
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

		private void setEnabled()
		{
			// Enabled only while a viewer is set and it has a window to zoom to.
			Enabled = victim != null && victim.Window != null;
		}

		private void attach()
		{
			if( victim != null ) {
				// Re-check the enabled state whenever the viewer's window changes.
				victim.WindowChanged += new EventHandler(victimWriggled);
			}
			setEnabled();
		}

		private void detach()
		{
			if( victim != null ) {
				victim.WindowChanged -= new EventHandler(victimWriggled);
			}
		}

		private void victimWriggled(object sender, EventArgs e)
		{
			setEnabled();
		}
	}
}
