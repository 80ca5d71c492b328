using System;
using System.ComponentModel;
using System.Windows.Forms;
using Dravarel.Adk.UI.Controls;

namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// Represents a menu item which uses ZoomRectangle
	/// </summary>
	[Serializable()]
	[DefaultProperty("CommandProcessor")]
	public class ZoomRectangleMenuItem : MenuItem
	{
		private ICommandProcessor broker;
		private IViewer viewer;
		private ZoomRectangle command;
		
		/// <summary>
		/// Constructor
		/// </summary>
		public ZoomRectangleMenuItem()
		{
			// Disabled until a command processor and a viewer with a window are both set; attach
			// recomputes this.
			Enabled = false;
		}
		
		/// <summary>
		/// Get or set the controller for all commands in the application
		/// </summary>
		[ Description("Gets or sets the object which links this menu item to all Viewers")
		, Category("Behavior")
		, DefaultValue(null) ]
		public ICommandProcessor CommandProcessor
		{
			get { return broker; }
			set
			{
				// Unhook from the current viewer before replacing anything, so a viewer is never
				// left subscribed twice.
				detach();
				broker = value;
				attach();
			}
		}
		
		/// <summary>
		/// Get or set the Viewer this button applies to
		/// </summary>
		[ Description("Gets or sets the Viewer this menu item applies to")
		, Category("Behavior")
		, DefaultValue(null) ]
		public IViewer Viewer
		{
			get { return viewer; }
			set
			{
				// Detach from the old viewer first; attach then subscribes to the new one and
				// refreshes the enabled and checked state.
				detach();
				viewer = value;
				attach();
			}
		}
		
		/// <summary>
		/// Handle a <see cref="MenuItem.Click"/> event by initiating or finishing the command
		/// </summary>
		/// <param name="e"><see cref="MenuItem.Click"/> event arguments</param>
		protected override void OnClick(EventArgs e)
		{
			// Checked is true only while a command is live, so an unchecked click starts one and a
			// checked click finishes it.
			if (!Checked)
			{
				command = new ZoomRectangle();
				command.Viewer = Viewer;
				command.Finished += command_Finished;
				// Starts the command at level 100; Start is called without a null check, so this
				// relies on the item being disabled when there is no processor.
				broker.Start(command, 100);
				setEnabledAndChecked();
			}
			else if (command != null)
			{
				command.Finish();
			}
			base.OnClick(e);
		}
		
		/// <summary>
		/// Release unmanaged resources used by a <see cref="ZoomRectangleMenuItem"/>
		/// and optionally release managed resources
		/// </summary>
		/// <param name="disposing"><b>true</b> to release both managed
		/// and unmanaged resources; <b>false</b> to release only unmanaged resources</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				detach();
				if (command != null)
				{
					command.Dispose();
					command = null;
				}
			}
			base.Dispose(disposing);
		}
		
		private void setEnabledAndChecked()
		{
			Enabled = broker != null &&
					  Viewer != null &&
			          Viewer.Window != null;
			// Checked follows the live command, not the clicks; it clears when command_Finished
			// drops the command.
			Checked = broker != null && command != null;
		}
		
		private void attach()
		{
			if (Viewer != null)
			{
				Viewer.WindowChanged += victimWriggled;
			}
			setEnabledAndChecked();
		}
		
		private void detach()
		{
			if (Viewer != null)
			{
				Viewer.WindowChanged -= victimWriggled;
			}
		}
		
		private void command_Finished(object sender, EventArgs e)
		{
			// Ignores Finished from an earlier command that has already been replaced, so only the
			// current one is disposed and cleared.
			if (sender == command)
			{
				command.Finished -= command_Finished;
				command.Dispose();
				command = null;
				setEnabledAndChecked();
			}
		}
		
		/// <summary>
		/// Runs whenever the viewer's window changes, so Enabled tracks whether the viewer
		/// currently has a window.
		/// </summary>
		private void victimWriggled(object sender, EventArgs e)
		{
			setEnabledAndChecked();
		}
	}
}
