using System;
using System.Windows.Forms;
using System.Drawing;

namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// A horizontal scroll bar with double values.
	/// </summary>
	public class HorizontalScrollBar : ScrollDoubleBar
	{
		/// <summary>
		/// Scrollbar Styles
		/// </summary>
		private const int SBS_HORZ = 0;

		/// <summary>
		/// Gets the Win32 CreateParams structure for this ScrollBar
		/// </summary>
		/// <value>
		/// Windows.Forms.CreateParams
		/// </value>
		protected override CreateParams CreateParams
		{
			get 
			{
				CreateParams createParams = base.CreateParams;
				// SBS_HORZ is zero, so this OR leaves the style unchanged; a scroll bar window is
				// horizontal unless the vertical bit is set.
				createParams.Style |= SBS_HORZ;
				return createParams;
			}
		}

		/// <summary>
		/// Returns the default size for the HorizontalScrollBar control.
		/// </summary>
		/// <value>
		/// System.Drawing.Size
		/// </value>
		protected override Size DefaultSize
		{
			get
			{
				Size size = base.DefaultSize;
				size.Height = SystemInformation.HorizontalScrollBarHeight;
				// Width is at least two arrows plus one thumb, so the thumb always has room
				// between the arrows.
				size.Width = Math.Max(size.Width, SystemInformation.HorizontalScrollBarArrowWidth * 2 + SystemInformation.HorizontalScrollBarThumbWidth);
				return size;
			}
		}

		/// <summary>
		/// Gets the length of this bar available to the thumb track.
		/// </summary>
		/// <value>
		/// Width in pixels
		/// </value>
		protected override int WorkingLength
		{
			get
			{
				// Track length is the width minus both arrows, but never less than one thumb
				// width, so a very narrow bar still reports a usable length.
				return Math.Max(this.Width - SystemInformation.HorizontalScrollBarArrowWidth * 2, SystemInformation.HorizontalScrollBarThumbWidth);
			}
		}
	}
}
