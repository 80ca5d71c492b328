using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Dravarel.Adk.UI.Controls {
	/// <summary>
	/// A specialized menu item which controls ExpandView-ness of a <see cref="Dravarel.Adk.UI.IViewer"/>
	/// object.  If the button or menu item needs to support <c>MessageBoxHelpButtonClicked</c> and
	/// <c>MouseButton2Pressed</c>, you should use <see cref="ExpandViewToolStripMenuItem"/> instead of this.
	/// </summary>
	/// <seealso cref="ExpandViewToolbarButton"/>
	/// <seealso cref="ExpandViewToolStripButton"/>
	/// <seealso cref="ExpandViewToolStripMenuItem"/>
	[
	Description("A menu item specialized for use as the Zoom Extent (\"shreddie\") command"),
	DefaultProperty("Viewer"),
	Serializable
	]
	public class ExpandViewMenuItem: MenuItem {
		public ExpandViewMenuItem() {
			// Starts disabled and unchecked until a viewer with a window is attached.
			Enabled = false;
			Checked = false;
		}

		/// <summary>
		/// The object the menu item controls
		/// </summary>
		[
		Description("Gets or sets the Viewer to which this command applies"),
		Category("Behavior"),
		DefaultValue(null)
		]
		public IViewer Viewer {
			get {
				return victim;
			}
			set {
				detach();
				victim = value;
				if (victim != null) {
					attach();
				}
			}
		}

		/// <summary>
		/// Toggles ExpandView before base.OnClick, so Click handlers already see the new view.
		/// </summary>
		protected override void OnClick(EventArgs e) {
			View	v = victim.View;
			v.ExpandView = !v.ExpandView;
			victim.SetView(v);
			base.OnClick (e);
		}
		protected override void Dispose(bool disposing) {
			if (disposing) {
				detach();
			}
			base.Dispose (disposing);
		}
		private void setEnabledAndChecked() {
			if (victim != null && victim.Window != null) {
				View	v = victim.View;
				bool	isCutAway = victim.View.ViewType == View.ProjectionType.CutAway;
				Enabled = !isCutAway;
				// A CutAway view is shown checked but disabled, matching the toolbar button.
				Checked = v.ExpandView | isCutAway;
			} else {
				Enabled = false;
				Checked = false;
			}
		}

		/// <summary>
		/// A menu item gets its own OnClick, so, unlike the toolbar button, no parent click
		/// subscription is needed.
		/// </summary>
		private void attach() {
			if (victim != null) {
				victim.WindowChanged += new EventHandler(victimWriggled);
				victim.ViewChanged += new ViewChangedEventHandler(viewChanged);
			}
			setEnabledAndChecked();
		}
		/// <summary>
		/// Removing a new delegate instance works because delegates compare equal by target and
		/// method.
		/// </summary>
		private void detach() {
			if (victim != null) {
				victim.WindowChanged -= new EventHandler(victimWriggled);
				victim.ViewChanged -= new ViewChangedEventHandler(viewChanged);
			}
		}
		private void victimWriggled(object sender, EventArgs e) {
			setEnabledAndChecked();
		}

		private void viewChanged(object sender, ViewChangedEventArgs e) {
			setEnabledAndChecked();
		}

		private IViewer	victim;
	}
}
