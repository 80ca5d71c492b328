namespace Dravarel.Adk
{
	using System;
	using System.Globalization;


	/// <summary>
	/// Represents a three-dimensional point.
	/// </summary>
	/// <remarks>
	/// <para>The point has three coordinates: X, Y, Z.</para>
	/// <para>
	/// While a <see cref="Point"/> defines a location, 
	/// a <see cref="Vector"/> defines a distance and direction relative to a point.
	/// </para>
	/// <para>
	/// Points are value types. When assigning a <see cref="Point"/> to 
	/// another <see cref="Point"/> a copy is made.
	/// </para>
	/// </remarks>
    [Serializable]
    [System.ComponentModel.TypeConverter(typeof(Advanced.PointConverter))]
    public struct Point : IEquatable<Point>
	{
		/// <summary>
		/// The default value of the struct has all three fields at zero, which is the origin.
		/// </summary>
		private double xv, yv, zv;


		/// <summary>
		///  Creates an instance of a <see cref="Point"/> with x, y and z coordinates.
		/// </summary>
		/// <param name="x">The x coordinate of the <see cref="Point"/>.</param>
		/// <param name="y">The y coordinate of the <see cref="Point"/>.</param>
		/// <param name="z">The z coordinate of the <see cref="Point"/>.</param>
		public Point (double x, double y, double z)
		{
			xv = x;
			yv = y;
			zv = z;
		}


		/// <summary>
		/// Gets or sets the point coordinate value for the X-axis.
		/// </summary>
		public double X
		{
			get
			{
				return xv;
			}
			set
			{
				xv = value;
			}
		}


		/// <summary>
		/// Gets or sets the point coordinate value for the Y-axis.
		/// </summary>
		public double Y
		{
			get
			{
				return yv;
			}
			set
			{
				yv = value;
			}
		}


		/// <summary>
		/// Gets or sets the point coordinate value for the Z-axis.
		/// </summary>
		public double Z
		{
			get
			{
				return zv;
			}
			set
			{
				zv = value;
			}
		}

		
		/// <summary>
		/// Gets a value that specifies if the point is finite (non NaN, non +/- infinity).
		/// </summary>
		public bool IsFinite 
		{ 
			get
			{
				// False if any single coordinate is NaN or positive or negative infinity.
				// Arithmetic on such a point spreads those values.
				return !(double.IsNaN(X) || double.IsInfinity(X) || 
					double.IsNaN(Y) || double.IsInfinity(Y) || 					
					double.IsNaN(Z) || double.IsInfinity(Z));
			}
		}

		/// <summary>
        /// Indicates whether this instance and another point are equal.
		/// </summary>
		/// <param name="other">Another point to compare to</param>
		/// <returns><c>true</c> if other and this instance are the same point; <c>false</c> otherwise</returns>
		public bool Equals(Point other)
		{
			// Shares the exact comparison of operator ==, so a point holding NaN is not Equal to
			// itself and cannot be found again by value in lists.
			return this == other;
		}

        /// <summary>
        /// Determines whether the specified <see cref="System.Object"/> is equal to this instance.
        /// </summary>
        /// <param name="obj">Another point to compare to</param>
        /// <returns><c>true</c> if other and this instance are the same point; <c>false</c> otherwise</returns>
        public override bool Equals(object obj)
        {
            // Returns false for null or any non-Point object before the unboxing cast, so the cast
            // cannot throw.
            return obj is Point && this == (Point)obj;
        }

        /// <summary>
        /// Returns the hash code for this instance.
        /// </summary>
        public override int GetHashCode()
        {
            // XOR ignores coordinate order, so (1,2,3) and (3,2,1) hash alike. Two equal
            // coordinates cancel, so (5,5,7) hashes the same as (0,0,7).
            return xv.GetHashCode() ^ yv.GetHashCode() ^ zv.GetHashCode();
        }

		
		/// <summary>
		/// Returns the string representation for this point.
		/// </summary>
		/// <returns>The string representation for this point.</returns>
		public override string ToString()
		{
			// Both the separator and the number format follow the current culture, so the text
			// changes between machines. With ";" and a decimal comma, (1.5,2,3) prints as
			// (1,5;2;3).
			string sep = CultureInfo.CurrentCulture.TextInfo.ListSeparator;			

			return "(" + xv.ToString() + sep + yv.ToString() + sep + zv.ToString() + ")";
		}
		

		
		/// <summary>
		/// Compares the values of two points for equality.
		/// </summary>
		/// <param name="a">first point to compare</param>
		/// <param name="b">second point to compare</param>
		/// <returns>True if the two points have the same X, Y, and Z values</returns>
		public static bool operator == (Point a, Point b)
		{
			// Coordinates are compared exactly, with no tolerance, so results of arithmetic that
			// differ by rounding are unequal. A point with a NaN coordinate is never equal to
			// anything, itself included, because NaN == NaN is false.
			return (a.xv == b.xv && a.yv == b.yv && a.zv == b.zv);			
		}

		
		/// <summary>
		/// Compares the values of two points for difference.
		/// </summary>
		/// <param name="left">First point to compare</param>
		/// <param name="right">Second point to compare</param>
		/// <returns>True if the points have different X, Y, or Z values</returns>
		public static bool operator != (Point left, Point right)
		{
			return !(left == right);
		}


		/// <summary>
		/// Creates a new <see cref="Point"/> by adding the vector v to the point a.
		/// </summary>
		/// <param name="a"><see cref="Point"/> to add.</param>
		/// <param name="v"><see cref="Vector"/> to add. </param>
		/// <returns>A new <see cref="Point"/> that is the value of the point and the vector added together.</returns>
		public static Point operator + (Point a, Vector v)
		{
			return new Point(a.xv + v.X, a.yv + v.Y, a.zv + v.Z);
		}


		/// <summary>
		/// Creates a new <see cref="Point"/> by adding the vector v to the point a.
		/// </summary>
		/// <param name="v"><see cref="Vector"/> to add.</param>
		/// <param name="a"><see cref="Point"/> to add. </param>
		/// <returns>A new <see cref="Point"/> that is the value of the point and the vector added together.</returns>
		public static Point operator + (Vector v, Point a)
		{
			// Vector plus point gives the same result as point plus vector.
			return new Point(a.xv + v.X, a.yv + v.Y, a.zv + v.Z);
		}


		/// <summary>
		/// Subtracts a vector from the input point.  
		/// </summary>
		/// <param name="a">The point to subtract from.</param>
		/// <param name="v">The vector to subtract.</param>
		/// <returns>The result of subtracting the input vector from the input point.</returns>
		public static Point operator - (Point a, Vector v)            
		{
			return new Point(a.xv - v.X, a.yv - v.Y, a.zv - v.Z);
		}


		/// <summary>
		/// Returns the vector difference between two input points. 
		/// </summary>
		/// <param name="a">Subtract one point from this other point.</param>
		/// <param name="b">Subtract one point from this other point.</param>
		/// <returns>The vector difference between the two input points.</returns>
		public static Vector operator - (Point a, Point b)
		{
			// The result points from b to a. For (5,5,5) - (1,2,3) it is (4,3,2). Swapping the
			// operands reverses the direction.
			return new Vector(a.xv - b.xv, a.yv - b.yv, a.zv - b.zv);
		}		

		
		/// <summary>
		/// Adds a vector to this point and returns the new point.
		/// </summary>
		public Point Add(Vector v)
		{
			return this + v;
		}


		/// <summary>
		/// Subtracts a vector from this point and returns the new point.
		/// </summary>
		public Point Subtract(Vector v)
		{
			return this - v;
		}


		/// <summary>
		/// Subtracts another point from this point and returns the vector difference.
		/// </summary>
		public Vector Subtract(Point pt)
		{
			return this - pt;
		}


		/// <summary>
		/// Interpolates between this point and a second point and returns the interpolated coordinates.
		/// </summary>
		public Point Interp(Point p2, double f)
		{
			// With f = 0 the result is this point and with f = 1 it is p2. Values outside 0..1
			// extrapolate along the line. For (0,0,0) to (10,20,30) with f = 0.25 the result is
			// (2.5,5,7.5). This form gives exactly p2 at f = 1.
			return new Point((1 - f) * xv + f * p2.xv, (1 - f) * yv + f * p2.yv, (1 - f) * zv + f * p2.zv);
		}
	}
}
