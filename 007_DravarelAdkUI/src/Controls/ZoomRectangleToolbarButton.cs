using System;
using System.ComponentModel;
using System.Windows.Forms;
using Dravarel.Adk.UI.Controls;

namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// Represents a button which uses ZoomRectangle
	/// </summary>
	[Serializable()]
	public class ZoomRectangleToolbarButton : ToolBarButton
	{
		private IViewer viewer;
		private ICommandProcessor broker;
		[NonSerialized]
		private ZoomRectangle command;
		
		/// <summary>
		/// Constructor
		/// </summary>
		public ZoomRectangleToolbarButton() :
			base()
		{
			// ToggleButton makes the toolbar flip Pushed before ButtonClick is raised, which
			// Parent_ButtonClick relies on.
			Style = ToolBarButtonStyle.ToggleButton;
			setEnabledAndPushed();
		}
		/// <summary>
		/// Get or set the controller for all commands in the application
		/// </summary>
		[ Description("Gets or sets the object which links this button to all Viewers")
		, Category("Behavior")
		, DefaultValue(null) ]
		public ICommandProcessor CommandProcessor
		{
			get { return broker; }
			set
			{
				detach();
				broker = value;
				attach();
			}
		}
		
		/// <summary>
		/// Get or set the Viewer this button applies to
		/// </summary>
		[ Description("Gets or sets the Viewer this button applies to")
		, Category("Behavior")
		, DefaultValue(null) ]
		public IViewer Viewer
		{
			get { return viewer; }
			set
			{
				detach();
				viewer = value;
				attach();
			}
		}
		
		/// <summary>
		/// Release unmanaged resources used by a <see cref="ZoomRectangleToolbarButton"/>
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
		
		private void attach()
		{
			// Parent may still be null when a property is set during designer initialisation, and
			// then no click handler is hooked.
			if (Parent != null)
			{
				Parent.ButtonClick += Parent_ButtonClick;
			}
			if (viewer != null)
			{
				viewer.WindowChanged += viewer_WindowChanged;
			}
			setEnabledAndPushed();
		}
		
		private void detach()
		{
			// Unhooks in the reverse order of attach, so a later attach never adds a second
			// handler.
			if (viewer != null)
			{
				viewer.WindowChanged -= viewer_WindowChanged;
			}
			if (Parent != null)
			{
				Parent.ButtonClick -= Parent_ButtonClick;
			}
		}
		
		private void setEnabledAndPushed()
		{
			Enabled = broker != null &&
					  viewer != null &&
			          viewer.Window != null;
			// Pushed is forced to false without a processor, so a live command is then finished
			// instead of being left running.
			Pushed = broker != null && command != null;
			if (command != null && !Pushed)
			{
				// The reference is dropped here, so a Finished event raised by this call fails the
				// sender check and the command is not disposed there.
				command.Finish();
				command = null;
			}
		}
		
		private void command_Finished(object sender, EventArgs e)
		{
			if (sender == command)
			{
				command.Finished -= command_Finished;
				command.Dispose();
				command = null;
				setEnabledAndPushed();
			}
		}
		
		private void Parent_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
		{
			// The toolbar raises ButtonClick for all its buttons, so only clicks on this button
			// with a processor set are handled.
			if (e.Button == this && broker != null)
			{
				// Pushed has already been toggled by the click, so true means the user has just
				// pressed the button in.
				if (Pushed)
				{
					command = new ZoomRectangle();
					command.Viewer = viewer;
					command.Finished += command_Finished;
					broker.Start(command, 100);
				}
				else if (command != null)
				{
					command.Finish();
				}
			}
		}
		
		private void viewer_WindowChanged(object sender, EventArgs e)
		{
			setEnabledAndPushed();
		}
	}
}
