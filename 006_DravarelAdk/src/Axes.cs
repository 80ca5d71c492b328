using System;

namespace Dravarel.Adk
{
	/// <summary>
	/// A right handed or left handed primary coordinate system defined by an origin point, a scale factor, and three orthogonal unit vectors.
	/// </summary>
	/// <remarks>
	/// <para>
	/// To transform model coordinates, after scaling to match the nominal file resolution or the object's resolution, the X axis
	/// is multiplied by the X component in the coordinate to transform, the Y axis is multiplied by the Y component, the Z axis
	/// is multiplied by the Z component, and
	/// then the origin point is added.
	/// </para>
	/// <para>
	/// An axes instance is immutable, although you may apply transformations to it.
	/// </para>
	/// </remarks>
	[Serializable]
	public class Axes : IEquatable<Axes>
	{
        /// <summary>
        /// Initializes a new instance of the axes class.
        /// </summary>
		public Axes()
		{
			// The default is identity axes: origin at zero, scale 1, unit right-handed axes.
			this.m_origin = new Point( 0.0, 0.0, 0.0 );
			this.m_scale = 1.0;
			this.m_xAxis = new Vector( 1.0, 0.0, 0.0 );
			this.m_yAxis = new Vector( 0.0, 1.0, 0.0 );
			this.m_zAxis = new Vector( 0.0, 0.0, 1.0 );
		}

        /// <summary>
        /// Initializes a new instance of an axes object.
        /// </summary>
        /// <param name="origin">The <see cref="Point" /> in a parent coordinate system of the origin of this coordinate system.</param>
		public Axes( Point origin )
		{
			this.m_origin = origin;
			this.m_scale = 1.0;
			this.m_xAxis = new Vector( 1.0, 0.0, 0.0 );
			this.m_yAxis = new Vector( 0.0, 1.0, 0.0 );
			this.m_zAxis = new Vector( 0.0, 0.0, 1.0 );
		}

        /// <summary>
        /// Initializes a new instance of an axes object.
        /// </summary>
        /// <param name="origin">The <see cref="Point" /> in a parent coordinate system of the origin of this coordinate system.</param>
        /// <param name="scale">The <see cref="double" /> scale factor from child to parent coordinates</param>
		public Axes( Point origin, double scale )
		{
			this.m_origin = origin;
			// Routing through setScaleAndVectors orthonormalises the axes and fixes the
			// handedness.
			this.setScaleAndVectors( scale, new Vector( 1.0, 0.0, 0.0 ), AxesHandedness.RightHanded, new Vector( 0.0, 0.0, 1.0 ) );
		}

        /// <summary>
        /// Initializes a new instance of an axes object.
        /// </summary>
        /// <param name="origin">The <see cref="Point" /> in a parent coordinate system of the origin of this coordinate system.</param>
        /// <param name="scale">The <see cref="double" /> scale factor from child to parent coordinates</param>
        /// <param name="xAxis">The X axis <see cref="Vector" />.</param>
		public Axes( Point origin, double scale, Vector xAxis )
		{
			this.m_origin = origin;
			this.setScaleAndVectors( scale, xAxis, AxesHandedness.RightHanded, new Vector( 0.0, 0.0, 1.0 ) );
		}

        /// <summary>
        /// Initializes a new instance of an axes object.
        /// </summary>
        /// <param name="origin">The <see cref="Point" /> in a parent coordinate system of the origin of this coordinate system.</param>
        /// <param name="scale">The <see cref="double" /> scale factor from child to parent coordinates</param>
        /// <param name="xAxis">The X axis <see cref="Vector" />.</param>
        /// <param name="handedness">The <see cref="AxesHandedness" />.</param>
		public Axes( Point origin, double scale, Vector xAxis, AxesHandedness handedness )
		{
			this.m_origin = origin;
			this.setScaleAndVectors( scale, xAxis, handedness, new Vector( 0.0, 0.0, 1.0 ) );
		}

        /// <summary>
        /// Initializes a new instance of an axes object.
        /// </summary>
        /// <param name="origin">The <see cref="Point" /> in a parent coordinate system of the origin of this coordinate system.</param>
        /// <param name="scale">The <see cref="double" /> scale factor from child to parent coordinates</param>
        /// <param name="xAxis">The X axis <see cref="Vector" />.</param>
        /// <param name="yAxis">The Y axis <see cref="Vector" />.</param>
        /// <param name="zAxis">The Z axis <see cref="Vector" />.</param>
		public Axes( Point origin, double scale, Vector xAxis, Vector yAxis, Vector zAxis )
		{
			this.m_origin = origin;
			// Only X and Z are used. Y is rebuilt from them, keeping just the handedness the three
			// given vectors imply.
			this.setScaleAndVectors( scale, xAxis, handedness(xAxis, yAxis, zAxis), zAxis);
		}

        /// <summary>
        /// Initializes a new instance of an axes object.
        /// </summary>
        /// <param name="origin">The <see cref="Point" /> in a parent coordinate system of the origin of this coordinate system.</param>
        /// <param name="scale">The <see cref="double" /> scale factor from child to parent coordinates</param>
        /// <param name="xAxis">The X axis <see cref="Vector" />.</param>
        /// <param name="handedness">The <see cref="AxesHandedness" />.</param>
        /// <param name="zAxis">The Z axis <see cref="Vector" />.</param>
		public Axes( Point origin, double scale, Vector xAxis, AxesHandedness handedness, Vector zAxis )
		{
			this.m_origin = origin;
			this.setScaleAndVectors( scale, xAxis, handedness, zAxis);
		}

        /// <summary>
        /// The axes' origin.
        /// </summary>
        public Point Origin
        {
            get
            {
                return m_origin;
            }
        }

        /// <summary>
        /// The axes' scale towards the parent axes.
        /// </summary>
        public double Scale
        {
            get
            {
                return m_scale;
            }
        }

        /// <summary>
        /// The axes' X vector in parent coordinates.
        /// </summary>
        public Vector XAxis
        {
            get
            {
                return m_xAxis;
            }
        }

        /// <summary>
        /// The axes' Y vector in parent coordinates.
        /// </summary>
        public Vector YAxis
        {
            get
            {
                return m_yAxis;
            }
        }

        /// <summary>
        /// The axes' Z vector in parent coordinates.
        /// </summary>
        public Vector ZAxis
        {
            get
            {
                return m_zAxis;
            }
        }

        /// <summary>
        /// Get the handedness of the axes, determined from the crossproduct of the xaxis with the yaxis.
        /// </summary>
        public AxesHandedness Handedness
        {
            get
            {
                return handedness(m_xAxis, m_yAxis, m_zAxis);
            }
        }

        private Point m_origin;
        private double m_scale;
        private Vector m_xAxis;
        private Vector m_yAxis;
        private Vector m_zAxis;

        /// <summary>Applies the specified transformation to a given Axes.</summary>
        /// <param name="axes">The <see cref="Axes" /> to transform.</param>
        /// <param name="transformation">The transformation to apply.</param>
        public static Axes operator *( Axes axes, Transformation transformation )
        {
            return axes.Transform( transformation );
        }

		/// <summary>Applies the forward transformation to this Axes.</summary>
		/// <param name="transformation">The <see cref="Transformation" /> to apply.</param>
        public Axes Transform( Transformation transformation )
        {
			return new Axes( 
				this.m_origin * transformation,
				this.m_scale / transformation,
				this.m_xAxis * transformation,
				this.m_yAxis * transformation,
                this.m_zAxis * transformation
			);
        }

        /// <summary>Applies the inverse transformation to a given Axes.</summary>
        /// <param name="axes">The Axes to transform.</param>
        /// <param name="transformation">The transformation to reverse.</param>
        public static Axes operator /( Axes axes, Transformation transformation )
        {
            return axes.InverseTransform( transformation );
        }

		/// <summary>Applies the inverse of a specified transformation to this axes.</summary>
		/// <param name="transformation">The <see cref="Transformation" /> to reverse.</param>
        public Axes InverseTransform( Transformation transformation )
        {
			return new Axes(
                this.m_origin / transformation,
                this.m_scale * transformation,
                this.m_xAxis / transformation,
                this.m_yAxis / transformation,
                this.m_zAxis / transformation
                );
        }

        /// <summary />
        public override int GetHashCode()
        {
        	// XOR of the parts is consistent with Equals, which compares the same five fields
        	// exactly.
        	return
				this.m_origin.GetHashCode() ^
				this.m_scale.GetHashCode() ^
				this.m_xAxis.GetHashCode() ^
				this.m_yAxis.GetHashCode() ^
				this.m_zAxis.GetHashCode();
        }

        /// <summary>
        /// Tests the equality of this axes with another.
        /// </summary>
        public virtual bool Equals(Axes other)
        {
            if ((object)other == null)
                return false;
    
            // The exact type must match, so a subclass instance never equals a base Axes.
            if (this.GetType() != other.GetType())
                return false;
    
            // Comparison is exact, with no tolerance, so axes rebuilt through a round trip may not
            // compare equal.
            return 
                this.m_origin == other.m_origin && 
                this.m_scale == other.m_scale &&
                this.m_xAxis == other.m_xAxis && 
                this.m_yAxis == other.m_yAxis && 
                this.m_zAxis == other.m_zAxis;
        }

        /// <summary>
        /// Tests the equality of this axes with another object.
        /// </summary>
        public override bool Equals(object obj)
        {
            return Equals(obj as Axes);
        }

        /// <summary>
        /// Tests the equality of two axes objects.
        /// </summary>
        /// <param name="left">A second <see cref="Axes" /> object.</param>
        /// <param name="right">A first <see cref="Axes" /> object.</param>
        public static bool operator ==(Axes left, Axes right)
        {
            if ((object)left == null)
                return (object)right == null;
            return left.Equals(right);
        }

        /// <summary>
        /// Tests for inequality of two axes.
        /// </summary>
        /// <param name="left">A second <see cref="Axes" /> object.</param>
        /// <param name="right">A first <see cref="Axes" /> object.</param>
        public static bool operator !=(Axes left, Axes right)
        {
            return !(left == right);
        }

        /// <summary />
        public override string ToString()
        {
            return string.Format("{{Handedness={0}, Origin={1}, Scale={2}, XAxis={3}, YAxis={4}, ZAxis={5}}}", Handedness, Origin, Scale, XAxis, YAxis, ZAxis);
        }

        private void setScaleAndVectors(double scale, Vector xAxis, AxesHandedness handedness, Vector zAxis)
        {
            // The exception is created but never thrown, so a negative scale is stored as given.
            if (scale < 0.0) new ArgumentOutOfRangeException("scale");
            this.m_scale = scale;
            // Z is only normalised. Y is made perpendicular to X and Z, and X is then rebuilt from
            // Y and Z, so a skewed X comes out orthogonal.
            this.m_zAxis = zAxis.Unit;
            // A handedness value outside the two cases leaves the X and Y axes unset.
            switch (handedness) {
            case AxesHandedness.LeftHanded:
                this.m_yAxis = xAxis.Cross(zAxis).Unit;
                this.m_xAxis = this.m_zAxis.Cross(this.m_yAxis);
                break;
            case AxesHandedness.RightHanded:
                this.m_yAxis = zAxis.Cross(xAxis).Unit;
                this.m_xAxis = this.m_yAxis.Cross(this.m_zAxis);
                break;
            }
        }

        private static AxesHandedness handedness(Vector xAxis, Vector yAxis, Vector zAxis)
        {
            // The sign of the triple product decides handedness. A degenerate set with product 0
            // counts as left-handed.
            if (xAxis.Dot(yAxis.Cross(zAxis)) > 0.0)
                return AxesHandedness.RightHanded;
            else
                return AxesHandedness.LeftHanded;
        }
    }
}
