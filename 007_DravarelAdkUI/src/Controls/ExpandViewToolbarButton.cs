using System;
using System.ComponentModel;
using System.Windows.Forms;
using Dravarel.Adk;

namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// A specialized toolbar button which controls ExpandView-ness of a <see cref="Dravarel.Adk.UI.IViewer"/>
	/// object.  Note that there's no actual Windows button state used to record the state, since none seems to exist.  If you want to support
	/// <c>MessageBoxHelpButtonClicked</c> and <c>MouseButton2Pressed</c> events from a toolstrip button,
	/// you should use <see cref="ExpandViewToolStripButton"/> instead.
	/// </summary>
	/// <seealso cref="ExpandViewMenuItem"/>
	/// <seealso cref="ExpandViewToolStripButton"/>
	/// <seealso cref="ExpandViewToolStripMenuItem"/>
	[
	Description("A toolbar button specialized for use as the Expand View command"),
	DefaultProperty("Viewer"),
	Serializable
	]
	public class ExpandViewToolbarButton : ToolBarButton {
		public ExpandViewToolbarButton() {
			// A toggle style lets Pushed show the ExpandView state. The button starts disabled and
			// unpushed until a viewer with a window is attached.
			Style = ToolBarButtonStyle.ToggleButton;
			Enabled = false;
			Pushed = false;
		}

		/// <summary>
		/// The object the button controls
		/// </summary>
		[
		Description("Gets or sets the Viewer this button can affect"),
		Category("Behavior"),
		DefaultValue(null)
		]
		public IViewer Viewer {
			get {
				return victim;
			}
			set {
				// Detaching first removes the handlers from any previous viewer, so a reassigned
				// button never follows two viewers at once.
				detach();
				victim = value;
				if (victim != null) {
					attach();
				}
			}
		}
		protected override void Dispose(bool disposing) {
			if (disposing) {
				detach();
			}
			base.Dispose (disposing);
		}

		private void attach() {
			if (Parent != null) {
				// Clicks are raised by the owning ToolBar, not the button, so the handler
				// subscribes on Parent and then filters by e.Button.
				Parent.ButtonClick += new ToolBarButtonClickEventHandler(buttonClick);
			}
			if (victim != null) {
				victim.WindowChanged += new EventHandler(victimWriggled);
				victim.ViewChanged += new ViewChangedEventHandler(viewChanged);
			}
			setEnabledAndPushed();
		}
		private void detach() {
			if (victim != null) {
				victim.WindowChanged -= new EventHandler(victimWriggled);
				victim.ViewChanged -= new ViewChangedEventHandler(viewChanged);
			}
			if (Parent != null) {
				Parent.ButtonClick -= new ToolBarButtonClickEventHandler(buttonClick);
			}
		}
		private void setEnabledAndPushed() {
			if (victim != null && victim.Window != null) {
				View	v = victim.View;
				// A CutAway view is shown as pushed but disabled, so the user cannot toggle it.
				bool	isCutAway = victim.View.ViewType == View.ProjectionType.CutAway;
				Enabled = !isCutAway;
				Pushed = v.ExpandView | isCutAway;
			} else {
				Enabled = false;
				Pushed = false;
			}
		}
		private void buttonClick(object sender, ToolBarButtonClickEventArgs e) {
			// The toolbar raises one event for all its buttons, so only clicks on this button are
			// acted on.
			if (e.Button == this) {
				if (victim != null) {
					View	v = victim.View;
					// The View is read, changed and handed back through SetView; the change only
					// reaches the viewer through SetView.
					v.ExpandView = !v.ExpandView;
					victim.SetView(v);
				}
			}
		}
		/// <summary>
		/// Window or view changes can alter the CutAway state or ExpandView, so the button state is
		/// refreshed on both.
		/// </summary>
		private void victimWriggled(object sender, EventArgs e) {
			setEnabledAndPushed();
		}

		private void viewChanged(object sender, ViewChangedEventArgs e) {
			setEnabledAndPushed();
		}

		private IViewer	victim;
	}
}
