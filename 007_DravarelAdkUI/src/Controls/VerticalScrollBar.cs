using System;
using System.Drawing;
using System.Windows.Forms;

namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// A vertical scroll bar with double values.
	/// </summary>
	public class VerticalScrollBar : ScrollDoubleBar
	{
		/// <summary>
		/// Scrollbar styles
		/// </summary>
		private const int SBS_VERT = 1;

		/// <summary>
		/// Returns the createParams
		/// </summary>
		/// <value>
		/// System.Windows.Forms.CreateParams
		/// </value>
		protected override CreateParams CreateParams
		{
			get 
			{
				CreateParams createParams = base.CreateParams;
				// Setting the vertical style bit is what turns the scroll bar window vertical.
				createParams.Style |= SBS_VERT;
				return createParams;
			}
		}

		/// <summary>
		/// Returns the default size
		/// </summary>
		/// <value>
		/// Default Size from base.
		/// </value>
		protected override Size DefaultSize
		{
			get
			{
				Size size = base.DefaultSize;
				size.Width = SystemInformation.VerticalScrollBarWidth;
				// Height is at least two arrows plus one thumb, so the thumb always has room
				// between the arrows.
				size.Height = Math.Max(size.Height, SystemInformation.VerticalScrollBarArrowHeight * 2 + SystemInformation.VerticalScrollBarThumbHeight);
				return size;
			}
		}

		/// <summary>
		/// Returns the workingvalue
		/// </summary>
		/// <value>
		/// Height in pixels
		/// </value>
		protected override int WorkingLength
		{
			get
			{
				// Track length is the height minus both arrows, but never less than one thumb
				// height, so a very short bar still reports a usable length.
				return Math.Max(this.Height - SystemInformation.VerticalScrollBarArrowHeight * 2, SystemInformation.VerticalScrollBarThumbHeight);
			}
		}
	}
} // End of Namespace
