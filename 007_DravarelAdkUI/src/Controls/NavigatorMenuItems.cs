/*
 * Toolbar buttons and menu items that step a ViewHistory forward or back and enable themselves
 * only while that step exists. Assigning ViewHistory detaches from the old history and attaches to
 * the new one. The Next and Previous subclasses subscribe to NextChanged or PreviousChanged there
 * and refresh Enabled from NextExists or PreviousExists. Toolbar buttons get clicks through their
 * parent ToolBar's ButtonClick event and filter for themselves, while menu items override OnClick.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Dravarel.Adk;


namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// Base class for navigator toolbar buttons.
	/// </summary>

	[Description("Base class for Previous and Next View toolbar buttons")]
	[DefaultProperty("ViewHistory")]

	public abstract class HistoryToolbarButton : ToolBarButton
	{
		private ViewHistory history;
		private ToolBar hooked;


		public HistoryToolbarButton()
		{
			// Stays disabled until a history is attached and reports that a step exists.
			Enabled = false;
		}


		//
		// ============ annotations for the Designer =================
		//
		/// <summary>
		/// The ViewHistory component, if any, attached to this control.
		/// </summary>

		[Description("A ViewHistory component connecting this button to some Viewer")]
		[Category("Behavior")]

		public ViewHistory ViewHistory {
			get { return history; }
			set {
				if (history != value) {
					// Detach runs while the old history is still stored, so subclasses can
					// unsubscribe from that history through the ViewHistory property.
					Detach();
					history = value;
					if (history != null) {
						Attach();
					}
				}
			}
		}


		/// <summary>
		/// Called only for clicks on this button while a history is set.
		/// </summary>
		[Description("")]
		[Category("Action")]
		protected abstract void OnClick(ToolBarButtonClickEventArgs e);


		[Description("")]
		[Category("Action")]

		protected virtual void Attach()
		{
			// Click events come from the owning toolbar, not from the button. A button given its
			// history before it had a Parent hooks the toolbar when the history next changes.
			if (Parent != null && hooked == null) {
				hooked = Parent;
				hooked.ButtonClick += new ToolBarButtonClickEventHandler(buttonClick);
			}
		}


		[Description("")]
		[Category("Action")]

		protected virtual void Detach()
		{
			// Unhooks exactly the toolbar recorded at hook time, even if Parent has changed since
			// then.
			if (hooked != null) {
				hooked.ButtonClick -= new ToolBarButtonClickEventHandler(buttonClick);
				hooked = null;
			}
		}


		//
		// ========== event listening and dispatching ==========
		//

		private void buttonClick(object sender, ToolBarButtonClickEventArgs e)
		{
			// The toolbar raises ButtonClick for every button it holds, so only clicks on this one
			// are passed on.
			if (e.Button == this && ViewHistory != null) {
				OnClick(e);
			}
		}


		//
		// ========== Disposable ==========
		//

		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				// Detach comes before history is cleared so subclasses can still reach the history
				// to unsubscribe.
				Detach();
				history = null;
			}
			base.Dispose(disposing);
		}
	}


	[Description("A toolbar button specialized for use as the Next View command")]

	public class NextViewToolbarButton : HistoryToolbarButton
	{
		public NextViewToolbarButton()
		{
		}


		//
		// ============ History attachment ==============
		//

		protected override void Attach()
		{
			if (ViewHistory != null) {
				ViewHistory.NextChanged += new EventHandler(nextChanged);
			}
			base.Attach();
			// Sets the state at once, rather than waiting for the first NextChanged.
			Enabled = (ViewHistory != null && ViewHistory.NextExists);
		}


		protected override void Detach()
		{
			// ViewHistory still holds the old history here, because the setter calls Detach before
			// replacing it.
			base.Detach();
			if (ViewHistory != null) {
				ViewHistory.NextChanged -= new EventHandler(nextChanged);
			}
		}


		//
		// ============ toolbar notifications ============
		//

		protected override void OnClick(ToolBarButtonClickEventArgs e)
		{
			if (ViewHistory != null) {
				ViewHistory.Next();
			}
		}


		//
		// ============ ViewHistory notifications =============
		//

		private void nextChanged(object sender, EventArgs e)
		{
			// Calls the base directly so only a missing toolbar hook is added, without subscribing
			// to NextChanged a second time.
			base.Attach();
			Enabled = (ViewHistory != null && ViewHistory.NextExists);
		}
	}


	[Description("A toolbar button specialized for use as the Previous View command")]

	public class PreviousViewToolbarButton : HistoryToolbarButton
	{
		public PreviousViewToolbarButton()
		{
		}


		//
		// ============ History attachment ==============
		//

		protected override void Attach()
		{
			if (ViewHistory != null) {
				ViewHistory.PreviousChanged += new EventHandler(previousChanged);
			}
			base.Attach();
			// Sets the state at once, rather than waiting for the first PreviousChanged.
			Enabled = (ViewHistory != null && ViewHistory.PreviousExists);
		}


		protected override void Detach()
		{
			base.Detach();
			if (ViewHistory != null) {
				ViewHistory.PreviousChanged -= new EventHandler(previousChanged);
			}
		}


		//
		// ============ toolbar notifications ============
		//

		protected override void OnClick(ToolBarButtonClickEventArgs e)
		{
			if (ViewHistory != null) {
				ViewHistory.Previous();
			}
		}


		//
		// ============ ViewHistory notifications =============
		//

		private void previousChanged(object sender, EventArgs e)
		{
			// Calls the base directly so only a missing toolbar hook is added, without subscribing
			// to PreviousChanged a second time.
			base.Attach();
			Enabled = (ViewHistory != null && ViewHistory.PreviousExists);
		}
	}


	/// <summary>
	/// A menu item specialized for use as the Next View command
	/// </summary>

	[Serializable]
	[Description("A menu item specialized for use as the Next View command")]
	[DefaultProperty("ViewHistory")]

	public abstract class HistoryMenuItem : MenuItem
	{
		/// <summary>
		/// Constructs a history menu item
		/// </summary>

		[Description("Constructs a history menu item")]

		public HistoryMenuItem()
		{
			// Disabled until a history is attached and reports that a step exists.
			Enabled = false;
			Checked = false;
		}


		//
		// ============ annotations for the Designer =================
		//
		/// <summary>
		/// The ViewHistory component, if any, attached to this control.
		/// </summary>

		[Description("A ViewHistory component connecting this button to some Viewer")]
		[Category("Behavior")]

		public ViewHistory ViewHistory {
			get { return history; }
			set {
				// Detach runs before the field changes, so subclasses unsubscribe from the old
				// history.
				if (history != value) {
					Detach();
					history = value;
					if (history != null) {
						Attach();
					}
				}
			}
		}


		//
		// ============ MenuItem notification ==============
		//

		protected abstract void Attach();

		protected abstract void Detach();


		//
		// ========== Disposable ==========
		//

		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				// Unsubscribes from the history still stored; the field itself is left set.
				Detach();
			}
			base.Dispose(disposing);
		}


		//
		// ============ fields ==============
		//

		private ViewHistory history;
	}


	[Serializable]
	[Description("A menu item specialized for use as the Next View command")]
	[DefaultProperty("ViewHistory")]

	public class NextViewMenuItem : HistoryMenuItem
	{
		public NextViewMenuItem()
		{
		}


		//
		// ============ MenuItem notifications ==============
		//

		protected override void OnClick(EventArgs e)
		{
			if (ViewHistory != null) {
				ViewHistory.Next();
			}
			// Navigation happens first, then the base raises the Click event.
			base.OnClick(e);
		}
		
		
		protected override void Attach()
		{
			if (ViewHistory != null) {
				ViewHistory.NextChanged += new EventHandler(nextChanged);
			}
			// Sets the state at once from the newly attached history.
			Enabled = (ViewHistory != null && ViewHistory.NextExists);
		}
		
		
		protected override void Detach()
		{
			// Reached from the setter before the field changes, so this is the old history.
			if (ViewHistory != null) {
				ViewHistory.NextChanged -= new EventHandler(nextChanged);
			}
		}
		
		
		//
		// ============ ViewHistory notifications =============
		//
		
		private void nextChanged(object sender, EventArgs e)
		{
			Enabled = (ViewHistory != null && ViewHistory.NextExists);
		}
	}


	[Serializable]
	[Description("A menu item specialized for use as the Previous View command")]
	[DefaultProperty("ViewHistory")]

	public class PreviousViewMenuItem : HistoryMenuItem
	{
		public PreviousViewMenuItem()
		{
		}


		//
		// ============ MenuItem notifications ==============
		//

		protected override void OnClick(EventArgs e)
		{
			// Steps back first, then the base raises the Click event.
			if (ViewHistory != null) {
				ViewHistory.Previous();
			}
			base.OnClick(e);
		}


		protected override void Attach()
		{
			if (ViewHistory != null) {
				ViewHistory.PreviousChanged += new EventHandler(previousChanged);
			}
			// Sets the state at once from the newly attached history.
			Enabled = (ViewHistory != null && ViewHistory.PreviousExists);
		}


		protected override void Detach()
		{
			if (ViewHistory != null) {
				ViewHistory.PreviousChanged -= new EventHandler(previousChanged);
			}
		}


		//
		// ============ ViewHistory notifications =============
		//

		private void previousChanged(object sender, EventArgs e)
		{
			Enabled = (ViewHistory != null && ViewHistory.PreviousExists);
		}
	}
}
