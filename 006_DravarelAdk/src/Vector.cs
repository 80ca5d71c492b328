namespace Dravarel.Adk
{
	using System;
	using System.Globalization;


	/// <summary>
	/// Represents a three-dimensional vector: a distance and direction relative to a <see cref="Point"/>.
	/// </summary>
	[Serializable]
	public struct Vector : IEquatable<Vector>
	{
		private double xv, yv, zv;

		/// <summary>
		/// Creates a <see cref="Vector"/> with x, y and z components.
		/// </summary>
		public Vector(double x, double y, double z)
		{
			xv = x;
			yv = y;
			zv = z;
		}

		/// <summary>Gets the X component.</summary>
		public double X { get { return xv; } }

		/// <summary>Gets the Y component.</summary>
		public double Y { get { return yv; } }

		/// <summary>Gets the Z component.</summary>
		public double Z { get { return zv; } }

		/// <summary>
		/// Gets a value that specifies if the vector is finite (non NaN, non +/- infinity).
		/// </summary>
		public bool IsFinite
		{
			get
			{
				return !(double.IsNaN(xv) || double.IsInfinity(xv) ||
					double.IsNaN(yv) || double.IsInfinity(yv) ||
					double.IsNaN(zv) || double.IsInfinity(zv));
			}
		}

		/// <summary>Gets the length of the vector.</summary>
		public double Length { get { return Math.Sqrt(LengthSquared); } }

		/// <summary>Gets the square of the length of the vector.</summary>
		public double LengthSquared { get { return xv * xv + yv * yv + zv * zv; } }

		/// <summary>
		/// Gets the vector of length 1 in the same direction; the zero vector gives NaN components.
		/// </summary>
		public Vector Unit { get { return this / Length; } }

		/// <summary>Scales this vector to length 1.</summary>
		public void Normalize()
		{
			this = Unit;
		}

		/// <summary>Returns the dot product of this vector and another.</summary>
		public double Dot(Vector v)
		{
			return xv * v.xv + yv * v.yv + zv * v.zv;
		}

		/// <summary>Returns the cross product of this vector and another (this × v).</summary>
		public Vector Cross(Vector v)
		{
			return new Vector(yv * v.zv - zv * v.yv, zv * v.xv - xv * v.zv, xv * v.yv - yv * v.xv);
		}

		/// <summary>Indicates whether this vector and another are exactly equal.</summary>
		public bool Equals(Vector other)
		{
			return this == other;
		}

		/// <summary>Determines whether obj is a vector equal to this one.</summary>
		public override bool Equals(object obj)
		{
			return obj is Vector && this == (Vector)obj;
		}

		/// <summary>Returns the hash code for this instance.</summary>
		public override int GetHashCode()
		{
			return xv.GetHashCode() ^ yv.GetHashCode() ^ zv.GetHashCode();
		}

		/// <summary>Returns the string representation for this vector, as <see cref="Point.ToString"/> does.</summary>
		public override string ToString()
		{
			string sep = CultureInfo.CurrentCulture.TextInfo.ListSeparator;

			return "(" + xv.ToString() + sep + yv.ToString() + sep + zv.ToString() + ")";
		}

		/// <summary>Compares two vectors exactly.</summary>
		public static bool operator ==(Vector a, Vector b)
		{
			return a.xv == b.xv && a.yv == b.yv && a.zv == b.zv;
		}

		/// <summary>Compares two vectors for difference.</summary>
		public static bool operator !=(Vector a, Vector b)
		{
			return !(a == b);
		}

		/// <summary>Adds two vectors.</summary>
		public static Vector operator +(Vector a, Vector b)
		{
			return new Vector(a.xv + b.xv, a.yv + b.yv, a.zv + b.zv);
		}

		/// <summary>Subtracts b from a.</summary>
		public static Vector operator -(Vector a, Vector b)
		{
			return new Vector(a.xv - b.xv, a.yv - b.yv, a.zv - b.zv);
		}

		/// <summary>Negates a vector.</summary>
		public static Vector operator -(Vector a)
		{
			return new Vector(-a.xv, -a.yv, -a.zv);
		}

		/// <summary>Scales a vector.</summary>
		public static Vector operator *(Vector a, double d)
		{
			return new Vector(a.xv * d, a.yv * d, a.zv * d);
		}

		/// <summary>Scales a vector.</summary>
		public static Vector operator *(double d, Vector a)
		{
			return a * d;
		}

		/// <summary>Divides each component by d.</summary>
		public static Vector operator /(Vector a, double d)
		{
			return new Vector(a.xv / d, a.yv / d, a.zv / d);
		}
	}
}
