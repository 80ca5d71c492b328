/*
 * A value type that holds a window's paper width, height and four margins as plain doubles, with
 * no range checks. Equality, hashing and the string form all read the same six fields.
 */
namespace Dravarel.Adk
{
	/// <summary>
	/// Paper size and margins of a window.
	/// </summary>
	public struct Paper : System.IEquatable<Paper>
	{
		double m_width;
		double m_height;
		double m_left;
		double m_right;
		double m_top;
		double m_bottom;


		public double Width
		{
			get { return m_width; }
			set { m_width = value; }
		}

		public double Height
		{
			get { return m_height; }
			set { m_height = value; }
		}


		public double LeftMargin
		{
			get { return m_left; }
			set { m_left = value; }
		}

		public double RightMargin
		{
			get { return m_right; }
			set { m_right = value; }
		}

		public double TopMargin
		{
			get { return m_top; }
			set { m_top = value; }
		}

		public double BottomMargin
		{
			get { return m_bottom; }
			set { m_bottom = value; }
		}

		public bool Equals(Paper other)
		{
			return this == other;
		}

		/// <summary>
		/// Returns false for null or a non-Paper object before unboxing, then compares the six
		/// fields.
		/// </summary>
		public override bool Equals(object obj)
		{
			return obj is Paper && this == (Paper)obj;
		}

		/// <summary>
		/// XORs the six field hashes, so equal papers hash alike; swapping two fields' values, such
		/// as left 1 and right 2, gives the same hash.
		/// </summary>
		public override int GetHashCode()
		{
			return m_width.GetHashCode()
				^ m_height.GetHashCode()
				^ m_left.GetHashCode()
				^ m_right.GetHashCode()
				^ m_top.GetHashCode()
				^ m_bottom.GetHashCode();
		}

		public override string ToString()
		{
			// The separator and each number's ToString both follow the current culture, so the
			// text differs between cultures.
			var listSeparator = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator;

			return "{Paper " + m_width.ToString() + listSeparator
				+ m_height.ToString() + listSeparator
				+ m_left.ToString() + listSeparator
				+ m_right.ToString() + listSeparator
				+ m_top.ToString() + listSeparator
				+ m_bottom.ToString() + "}";
		}

		public static bool operator ==(Paper a, Paper b)
		{
			return a.m_width == b.m_width
				&& a.m_height == b.m_height
				&& a.m_left == b.m_left
				&& a.m_right == b.m_right
				&& a.m_top == b.m_top
				&& a.m_bottom == b.m_bottom;
		}

		public static bool operator !=(Paper left, Paper right)
		{
			return !(left == right);
		}
	}
}
