using System;
using System.Windows.Forms;

namespace Dravarel.Adk.UI.Controls
{
	/// <summary>
	/// A scroll bar over a range of doubles: First and Last are the ends of the range, ValueFirst
	/// and ValueLast the ends of the thumb, each pair in the bar's own direction (left to right,
	/// top to bottom), which may run from a larger value to a smaller one. The range shown takes in
	/// the thumb when it lies outside First..Last. The bar itself is a Windows Forms scroll bar,
	/// vertical when the derived class's CreateParams set the SBS_VERT style, whose track is
	/// WorkingLength steps long.
	/// </summary>
	public abstract class ScrollDoubleBar : Control
	{
		/// <summary>The event parameter for Scroll: a handler may move the thumb it proposes.</summary>
		public class ScrollEventArgs : EventArgs
		{
			private ScrollEventType type;

			public ScrollEventArgs( ScrollEventType type, double newValueLow, double newValueHigh )
			{
				this.type = type;
				NewValueLow = newValueLow;
				NewValueHigh = newValueHigh;
			}

			public ScrollEventType Type { get { return type; } }

			/// <summary>The new ValueFirst.</summary>
			public double NewValueLow;

			/// <summary>The new ValueLast.</summary>
			public double NewValueHigh;
		}

		public delegate void ScrollEventHandler( object sender, ScrollEventArgs e );

		public event ScrollEventHandler Scroll;

		private ScrollBar bar;
		private double first, last = 1, valueFirst, valueLast = 1;
		private double rangeFirst, rangeLast = 1;

		protected ScrollDoubleBar()
		{
			if( ( CreateParams.Style & 1 ) != 0 )
				bar = new VScrollBar();
			else
				bar = new HScrollBar();
			bar.Dock = DockStyle.Fill;
			bar.TabStop = false;
			bar.Scroll += new System.Windows.Forms.ScrollEventHandler( bar_Scroll );
			Controls.Add( bar );
		}

		/// <summary>The length of the bar available to the thumb track, in pixels.</summary>
		protected abstract int WorkingLength { get; }

		public double First { get { return first; } set { first = value; update(); } }
		public double Last { get { return last; } set { last = value; update(); } }
		public double ValueFirst { get { return valueFirst; } set { valueFirst = value; update(); } }
		public double ValueLast { get { return valueLast; } set { valueLast = value; update(); } }

		protected override void OnResize( EventArgs e )
		{
			base.OnResize( e );
			update();
		}

		/// <summary>Sets the inner bar: the track is WorkingLength steps over the range shown.</summary>
		private void update()
		{
			bool up = first <= last;
			rangeFirst = up ? Math.Min( first, Math.Min( valueFirst, valueLast ) ) : Math.Max( first, Math.Max( valueFirst, valueLast ) );
			rangeLast = up ? Math.Max( last, Math.Max( valueFirst, valueLast ) ) : Math.Min( last, Math.Min( valueFirst, valueLast ) );
			int n = Math.Max( WorkingLength, 1 );
			double span = rangeLast - rangeFirst;
			if( span == 0 || double.IsNaN( span ) || double.IsInfinity( span ) )
				return;
			int thumb = Math.Max( 1, Math.Min( n, (int)Math.Round( n * ( valueLast - valueFirst ) / span ) ) );
			int pos = (int)Math.Round( n * ( valueFirst - rangeFirst ) / span );
			bar.Minimum = 0;
			bar.Maximum = n - 1;
			bar.LargeChange = thumb;
			bar.SmallChange = Math.Max( 1, thumb / 8 );
			bar.Value = Math.Max( 0, Math.Min( n - thumb, pos ) );
		}

		/// <summary>
		/// Raises Scroll with the thumb the inner bar proposes, then takes the thumb the handlers
		/// leave (the inner bar applies e.NewValue after this returns).
		/// </summary>
		private void bar_Scroll( object sender, System.Windows.Forms.ScrollEventArgs e )
		{
			int n = Math.Max( WorkingLength, 1 );
			double low = rangeFirst + ( rangeLast - rangeFirst ) * e.NewValue / n;
			ScrollEventArgs args = new ScrollEventArgs( e.Type, low, low + ( valueLast - valueFirst ) );
			OnScroll( args );
			valueFirst = args.NewValueLow;
			valueLast = args.NewValueHigh;
			update();
			e.NewValue = bar.Value;
		}

		protected virtual void OnScroll( ScrollEventArgs e )
		{
			if( Scroll != null )
				Scroll( this, e );
		}
	}
}
