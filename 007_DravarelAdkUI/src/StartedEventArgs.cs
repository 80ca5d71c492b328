using System;

namespace Dravarel.Adk.UI
{
	/// <summary>
	/// The event parameter for <see cref="Command.Started"/>: the overlay set the command may use
	/// for its temporary graphics.
	/// </summary>
	public class StartedEventArgs : EventArgs
	{
		private OverlaySet temporaryGraphics;

		public StartedEventArgs( OverlaySet temporaryGraphics )
		{
			this.temporaryGraphics = temporaryGraphics;
		}

		public OverlaySet TemporaryGraphics
		{
			get { return temporaryGraphics; }
		}
	}
}
