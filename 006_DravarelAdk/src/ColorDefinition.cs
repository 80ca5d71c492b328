using System;
using System.Drawing;

namespace Dravarel.Adk
{
	/// <summary>
	/// Represents a primary color definition.
	/// </summary>
	public struct ColorDefinition : IEquatable<ColorDefinition>
	{
        /// <summary>
        /// At most one of the two flags is set. When neither is set the colour is Unset, and only
        /// the flagged field carries meaning.
        /// </summary>
        private bool m_isIndex;
        private bool m_isArgb;
        private int m_index;
        private int m_argb;

        private ColorDefinition(bool isIndex, bool isArgb, int index, int argb)
        {
            this.m_isIndex = isIndex;
            this.m_isArgb = isArgb;
            this.m_index = index;
            this.m_argb = argb;
        }

		/// <summary>
		/// Unset color.
		/// </summary>
		public static ColorDefinition Unset
		{
			get {return new ColorDefinition(false, false, 0, 0);}
		}

		/// <summary>
		/// A color palette index.
		/// </summary>
		public static ColorDefinition FromIndex(int index)
		{
            // A palette index must be between 0 and 255 inclusive.
            if (index < 0 || index > 255)
				throw new ArgumentOutOfRangeException("index");
            return new ColorDefinition(true, false, index, 0);
		}

		///<summary>
		/// A fixed color value.
		/// </summary>
		public static ColorDefinition FromArgb(int argb)
		{
            // Any int is accepted, including a negative one, which is just an ARGB value with the
            // top alpha bit set.
            return new ColorDefinition(false, true, 0, argb);
		}

		///<summary> Return whether color is currently unset. </summary>
		public bool IsUnset
		{
			get {return !m_isIndex && !m_isArgb;}
		}
	
		///<summary> Returns whether color has a value for <see cref="Index" />. </summary>
		public bool IsIndex
		{
			get {return m_isIndex;}
		}
	
		///<summary> Returns whether color has a value for <see cref="Argb" />. </summary>
		public bool IsArgb
		{
			get {return m_isArgb;}
		}
        
		/// <summary>
		/// Color information as an index into the color palette.
		/// </summary>
		public int Index
		{
			get
			{
				if (!m_isIndex)
					throw new InvalidOperationException("This color definition is not an index into the document color map.");
            	return m_index;
			}
		}
		
		/// <summary>
		/// Color information as a fixed ARGB integer value in which the highest order 8 bits are the alpha value,
		/// the next 8 bits are the red value, the third 8 bits are the green value, and the lowest order 8 bits are the blue value.
		/// </summary>
		public int Argb
		{
			get
			{
				if (!m_isArgb)
					throw new InvalidOperationException("This color definition is not a fixed ARGB value.");
				return m_argb;
			}
		}

		/// <summary />
		public override string ToString()
		{
			if (m_isArgb)
			{
				Color c = Color.FromArgb(m_argb);
				return "ColorDefinition [A=" + c.A.ToString() + " R=" + c.R.ToString() + " G=" + c.G.ToString() + " B=" + c.B.ToString() + "]";
			}
			else if (m_isIndex)
				return "ColorDefinition [Index=" + m_index.ToString() + "]";
			else
				return "ColorDefinition [Unset]";
		}

		/// <summary />
		public override int GetHashCode()
		{
			// The hash mixes in only the active field, so a stale value in the inactive field
			// cannot change it.
			int hash = m_isIndex.GetHashCode() ^ m_isArgb.GetHashCode();
			if (m_isArgb)
				return hash ^ m_argb.GetHashCode();
			else if (m_isIndex)
				return hash ^ m_index.GetHashCode();
			else
				return hash;
		}

		/// <summary />
		public static bool operator ==(ColorDefinition left, ColorDefinition right)
        {
            if (left.m_isIndex != right.m_isIndex || left.m_isArgb != right.m_isArgb)
                return false;
            // Once the flags match, only the active field is compared. Two Unset colours compare
            // the index, which both hold as 0, so they are equal.
            if (left.m_isArgb)
            	return left.m_argb == right.m_argb;
            else
            	return left.m_index == right.m_index;
        }

		/// <summary />
		public static bool operator !=(ColorDefinition left, ColorDefinition right)
		{
			return !(left == right);
		}

		/// <summary />
		public bool Equals(ColorDefinition other)
		{
			return this == other;
		}

		/// <summary />
		public override bool Equals(object obj)
		{
			return obj is ColorDefinition && this == (ColorDefinition)obj;
		}
	}
}
