using System;
using System.Runtime.InteropServices;

namespace Dravarel.Adk
{
	/// <summary>
	/// An arbitrarily rotated 2D arc between two points.
	/// </summary>
	/// <remarks>Use arcs carefully.  Some functions in the ADK will ignore arcs.  You should expect arcs to be supported
	/// on solid and open polylines at the very least, and on polylines and polygons in plain objects.</remarks>
	[Serializable]
	public struct Arc
	{
		/// <summary>
		/// A bulge of zero means a straight segment. Members that divide by the bulge (Center,
		/// Radius) give infinite or undefined values in that case.
		/// </summary>
		private Point m_start;
		private Point m_end;
		private double m_bulge;
		private Vector m_up;

		/// <summary>
		/// These native helpers work on a unit chord. Callers scale the results by the chord length
		/// or by its square.
		/// </summary>
		[DllImport("isicor14.dll", CallingConvention=System.Runtime.InteropServices.CallingConvention.Winapi)]
        private static extern double VELVOVOArcLength(double b); 
        [DllImport("isicor14.dll", CallingConvention=System.Runtime.InteropServices.CallingConvention.Winapi)]
        private static extern double VELVOVOArcSegmentArea(double b);
        [DllImport("isicor14.dll", CallingConvention=System.Runtime.InteropServices.CallingConvention.Winapi)]
        private static extern double VELVOVOArcSegmentCoG(double b);
        [DllImport("isicor14.dll", CallingConvention=System.Runtime.InteropServices.CallingConvention.Winapi)]
        private static extern double VELVOVOArcSplit(double f, double b, out double b1, out double px, out double py, out double tx, out double ty, out double b2);

        /// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="start">
		/// The start <see cref="Point" />.
		/// </param>
		/// <param name = "bulge">
		/// The bulge of the arc, where the bulge is the minimum perpendicular distance from the line between the
		/// <paramref name="start" /> and <paramref name="end" /> points, divided by half the line length, with a
		/// minus sign for left turning arcs (arcs bulging to the right of the path from start to end given the
		/// cross-product rule).
		/// </param>
		/// <param name="up">
		/// A up <see cref="Vector" />.  The up vector is used to construct the plane the arc lies in, and also
		/// to guide the placement of the arc center point if both the arc bulge and the distance between the start
		/// and end points are great enough that more than one circular arc might be formed.
		/// </param>
		/// <param name = "end">
		/// The end <see cref="Point" />.
		/// </param>
		public Arc(Point start, double bulge, Vector up, Point end)
		{
			m_start = start;
			m_end = end;
			m_bulge = bulge;
			m_up = up;
		}

		/// <summary>
		/// Convenience constructor for linear segments.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The resulting arc is linear, with a <see cref="Bulge" /> value of zero, and up with the <see cref="Up">Up</see> property 
		/// has a value of <c>(0,0,1)</c>.
		/// </para>
		/// </remarks>
		/// <param name="start">The start <see cref="Point" />.</param>
		/// <param name="end">The end <see cref="Point" />.</param>
		public Arc(Point start, Point end)
		{
			m_start = start;
			m_end = end;
			m_bulge = 0.0;
			m_up = new Vector(0.0, 0.0, 1.0);
		}


		/// <summary>
		/// The start of the arc
		/// </summary>
		public Point Start { get { return m_start; } set { m_start = value; } }

		/// <summary>
		/// The end of the arc
		/// </summary>
		public Point End { get { return m_end; } set { m_end = value; } }

		/// <summary>
		/// The center of the arc, equal to the center of the circle of which the arc is a segment.
		/// </summary>
		/// <remarks>
		/// <para>
		/// This value will have no numeric value if the arc is linear.
		/// </para>
		/// </remarks>
		public Point Center
		{
			get
			{
				// The centre offset from the chord midpoint is chord·(1/b − b)/4. For a
				// semicircle, b = 1, the offset is zero and the centre is the midpoint.
				Vector toC = RightVector * (1.0 / m_bulge - m_bulge) / 4.0;
				return m_start.Interp(m_end, 0.5) - toC;
			}
		}

		/// <summary>
		/// The center of gravity of the arc segment.
		/// </summary>
		/// <remarks>
		/// <para>
		/// This value will have no numeric value if the arc is linear.  The arc segment is defined as the area
		/// bounded by the arc and the chord connecting the start and end points.
		/// </para>
		/// </remarks>
		public Point SegmentCenterofGravity
		{
			get
			{
				// The native centre-of-gravity value is a fraction of the chord, applied along
				// RightVector, which already has the chord's length.
				return m_start.Interp(m_end, 0.5) + (VELVOVOArcSegmentCoG(m_bulge) * RightVector);
			}
		}

		/// <summary>
		/// The bulge <see cref="double" /> of the arc.
		/// </summary>
		public double Bulge { get { return m_bulge; } set { m_bulge = value; } }

		/// <summary>
		/// The up <see cref="Vector" /> used to construct the plane the arc lies in.
		/// </summary>
		public Vector Up { get { return m_up; } set { m_up = value; } }
		/// <summary>
		/// A <see cref="Vector" /> pointing from the midpoint of the arc in the opposite direction from the
		/// arc center, parallel to the arc plane, and perpendicular to the arc chord.
		/// </summary>
		private Vector RightVector
		{
			get
			{
				Vector chord;
				Vector axis;
				Vector right;
				chord = m_end - m_start;
				// Crossing twice projects Up onto the plane normal to the chord, so Up need not be
				// exactly perpendicular to the chord.
				axis = chord.Cross(m_up);
				axis = axis.Cross(chord);
				axis = axis.Unit;
				// Because axis is a unit vector, right has the chord's length. Center and
				// SegmentCenterofGravity rely on this scaling.
				right = chord.Cross(axis);
				return right;
			}
		}

		/// <summary>
		/// The normal <see cref="Vector" /> of the plane the arc is in.
		/// </summary>
		/// <remarks>
		/// <para>
		/// It's computed from the chord and the up vector using the cross product, as the up
		/// vector may not always be exactly perpendicular to the direction from start to end.
		/// </para>
		/// </remarks>
		public Vector PlaneNormal
		{
			get
			{
				Vector toEnd = m_end - m_start;
				Vector plane = toEnd.Cross(m_up);
				plane = plane.Cross(toEnd);
				return plane.Unit;
			}
		}

		/// <summary>
		/// The radius of the arc, equal to the radius of the circle of which the arc is a segment.
		/// </summary>
		/// <remarks>
		/// <para>
		/// This value will have no numeric value if the arc is linear.
		/// </para>
		/// </remarks>
		public double Radius
		{
            get
            {
                // Radius is chord·(1/b + b)/4. For a chord of 2 and b = 1 this gives 1, a
                // semicircle.
                return (m_end-m_start).Length*(1.0/m_bulge+m_bulge)/4.0;
            }
		}

		/// <summary>
		/// The area of the circular sector bounded by the arc.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The area of the sector is defined as the area bounded by the arc and the lines from the arc endpoints
		/// to the center of the circular arc.
		/// </para>
		/// </remarks>
		public double SectorArea
		{
			get
			{
				double r = Radius;
				// Sector area is r²·2·atan(b), because the swept angle is 4·atan(b). A zero bulge
				// gives an infinite radius times zero, which is NaN, and that is reported as
				// infinity.
				double area = r * r * 2 * Math.Atan(m_bulge);
				if (Double.IsNaN(area))
					return Double.PositiveInfinity;
				return area;
			}
		}

		/// <summary>
		/// The area of the circular segment bounded by the arc and the chord between its end points.
		/// </summary>
		public double SegmentArea
		{
			// The native area is for a unit chord, so it scales with the square of the chord
			// length.
			get { return VELVOVOArcSegmentArea(m_bulge) * (m_end - m_start).LengthSquared; }
		}

		/// <summary>
		/// The length of the arc.
		/// </summary>
		public double Length { get { return (VELVOVOArcLength(m_bulge) * (m_end - m_start).Length); } }

        /// <summary>
        /// Split the arc at a specified proportion along its length.
        /// </summary>
        /// <remarks>
        /// <para>
        /// Use this method to divide a bulged line in two.  This method
        /// does not modify the arc it is called on.  Instead, it returns the
        /// two bulges of the corresponding arcs to either side of the split
        /// point, the split point, and the tangent at the split point.
        /// </para>
        /// </remarks>
        /// <param name="prop">The <see cref="double"/> proportion in fractional units of the arc
        /// length along which the split will occur.</param>
        /// <param name="bulge1">The first <see cref="double"/> bulge value.</param>
        /// <param name="P">The <see cref="Point"/> where the split occurs.</param>
        /// <param name="tangent">The <see cref="Vector" /> tangent to the point the split occurs at.</param>
        /// <param name="bulge2">The second <see cref="double"/> bulge value.</param>
        /// <seealso cref="Snap"/>
		public void Split(double prop, out double bulge1, out Point P, out Vector tangent, out double bulge2)
		{
            Vector arc;
            arc = End - Start;
            // A straight segment is split by simple interpolation and needs no native call.
            if (m_bulge == 0)
            {
                P = Start + arc * prop;
                tangent = arc.Unit;
                bulge1 = bulge2 = 0.0;
                return;
            }
            else
            {
                double px, py, tx, ty, b1, b2;
                // The native split takes the position on −1..1, so prop 0.5 maps to 0, the chord
                // midpoint.
                VELVOVOArcSplit(prop * 2 - 1, m_bulge, out b1, out px, out py, out tx, out ty, out b2);
                double l = arc.Length;
                Vector up = arc.Cross(m_up).Unit;
                // The native call returns the split point as fractions of the chord, with py
                // measured from the midpoint, so it is scaled back here. Zero terms are skipped.
                P = m_start + (0.5 + py) * arc;
                if (px != 0.0)
                    P = P + px * up * l;
                tangent = new Vector(0.0, 0.0, 0.0);
                if (tx != 0.0)
                    tangent = tangent + tx * up;
                if (ty != 0.0)
                    tangent = tangent + ty * arc / l;
                bulge1 = b1;
                bulge2 = b2;
            }
		}
		/// <summary>
		/// Snaps a <see cref="Point" /> to the arc and returns a value indicating the proportion of the arc
		/// where the closest point may be found.
		/// </summary>
		/// <remarks>
		/// <para>
		/// This method returns a number <c>n</c> indicating how the supplied point <paramref name="p" /> relates to the arc.
		/// If <c>n</c> is less than <c>0</c>, the closest point on the arc to <paramref name="p" /> lies beyond the start
		/// point.   If <c>n</c> is greater than <c>1</c>, the closest point on the arc to <paramref name="p" />
		/// lies beyond the end point of the arc.  However, the closest point on the arc to the supplied point
		/// may lie anywhere between the start and end points inclusive.
		/// </para>
		/// <p>
		/// <note>
		/// This method assumes that the point <paramref name="p" /> is on or near the arc path, as this method
		/// assumes the shortest projection to the arc lies in the normal plane that intersects both the
		/// point and the center of the circle from which the arc is a segment.
		/// </note>
		/// </p>
		/// </remarks>
		/// <param name="p">The <see cref="Point" /> to snap to the arc.</param>
		/// <returns>A <see cref="double" /> value which is the proportion of the arc length at which the snap occurs.</returns>
		public double Snap(Point p)
		{
			Vector arc;
			arc = m_end - m_start;
			// Near-straight arcs are treated as lines to avoid dividing by a tiny atan(bulge)
			// below.
			if (Math.Abs(m_bulge) < 1e-6)
			{
				Vector result;
				result = p - m_start;
				return result.Dot(arc) / arc.LengthSquared;
			}
			{
				Vector z;
				Point c;
				Vector d, zxd;
				Vector axis = arc.Cross(m_up);
				axis = axis.Cross(arc);
				z = axis.Unit;
				c = this.Center;
				// p is projected into the arc plane before the angle from the centre is measured.
				d = p - z * z.Dot(p - c) - c;
				zxd = arc.Cross(z);
				// Flipping the reference direction for negative bulges keeps the result rising
				// from start to end.
				if (m_bulge < 0)
					zxd = -zxd;
				// The angle is measured from the mid-arc direction and divided by the total swept
				// angle 4·atan(b), then offset by 0.5 so the start maps to 0 and the end to 1.
				return Math.Atan2(z.Dot(zxd.Cross(d)), zxd.Dot(d)) / (4 * Math.Atan(m_bulge)) + 0.5;
			}
		}
		
		/// <summary>
		/// Get a description of the Arc.
		/// </summary>
		/// <returns>&quot;{Start=[0,0,0],End=[1,0,0],Bulge=0.2,
		/// Up=[0,0,1]}&quot;</returns>
		public override string ToString()
		{
			return "{Start=" + m_start.ToString() + ",End=" + m_end.ToString() + ",Bulge=" + m_bulge.ToString() + ",Up=" + m_up.ToString() + "}";
		}

		/// <summary>
		/// Applies the specified transformation to a given Arc.
		/// </summary>
		/// <param name="arc">The <see cref="Arc" /> to transform.</param>
		/// <param name="transformation">The transformation to apply.</param>
		/// <returns>The transformed <see cref="Arc" />.</returns>
		public static Arc operator*(Arc arc, Transformation transformation)
		{
			return arc.Transform(transformation);
		}

		/// <summary>
		/// Applies the forward transformation to this Arc.
		/// </summary>
		/// <param name="transformation">The <see cref="Transformation" /> to apply.</param>
		public Arc Transform(Transformation transformation)
		{
			// A mirroring transformation reverses the turning direction, so the bulge only changes
			// sign.
			return new Arc(
				m_start * transformation,
				m_bulge * transformation.Mirroredness,	// perform simple sign changes
				m_up * transformation,
				m_end * transformation
			);
		}

		/// <summary>
		/// Applies the inverse transformation to a given <see cref="Arc" />.
		/// </summary>
		/// <param name="arc">The <see cref="Arc" /> to transform.</param>
		/// <param name="transformation">The transformation to reverse.</param>
		/// <returns>The transformed <see cref="Arc" />.</returns>
		public static Arc operator/(Arc arc, Transformation transformation)
		{
			return arc.InverseTransform(transformation);
		}

		/// <summary>
		/// Applies the inverse of a specified transformation to this arc.
		/// </summary>
		/// <param name="transformation">The <see cref="Transformation" /> to reverse.</param>
		public Arc InverseTransform(Transformation transformation)
		{
			return new Arc(
				m_start / transformation,
				m_bulge / transformation.Mirroredness,	// perform simple sign changes
				m_up / transformation,
				m_end / transformation
			);
		}
	}
}
